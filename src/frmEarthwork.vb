''' <summary>
''' Estimates earthwork production and duration for each mass-haul section of the active COGO model,
''' splitting each section's work into short, medium and long haul portions done by dozers, scrapers
''' and trucks. On load it takes the active model, builds fixed equipment catalogs, and gives every
''' section with a positive quantity in a class one unit of the first model in that class. Picking a
''' section fills the display; changing an equipment model, unit count or quantity then recomputes
''' production as count × A × haul distance ^ B and time as quantity ÷ production, always on the
''' selected section. Clicking OK stores the model back in the active slot and closes.
''' </summary>
Public Class frmEarthwork
    ''' <summary>
    ''' The model being edited; every handler reads and writes its MassSection entries through the
    ''' section combo's SelectedIndex, and it is only assigned back to ExpertSystem when OK is
    ''' clicked.
    ''' </summary>
    Dim Model As COGOData
    ''' <summary>
    ''' Equipment catalogs whose index order matches the items in the matching type combo, so a
    ''' combo's SelectedIndex picks the A and B used for production.
    ''' </summary>
    Dim Dozers() As Hauler
    Dim Scrapers() As Hauler
    Dim Trucks() As Hauler
    ''' <summary>
    ''' Catalog sizes, set in Load and used both for ReDim and for filling the type combos.
    ''' </summary>
    Dim numDozer, numScraper, numTruck As Integer

    Public Sub New()
        InitializeComponent()
        ' The OK handler is attached here rather than with Handles, once, when the form is built.
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Puts the edited model into the active slot before closing; closing the form any other
        ' way skips this assignment.
        ExpertSystem.COGO(ExpertSystem.activeCOGO) = Model
        Me.Close()
    End Sub

    Private Sub frmEarthwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' The per-section defaults computed below are written into this model during load, before
        ' the user changes anything.
        Model = ExpertSystem.COGO(ExpertSystem.activeCOGO)

        ' Section combo items are 1-based labels, so item k maps to MassSection(k - 1) through
        ' SelectedIndex.
        For i = 0 To Model.numMassSection - 1
            cmbEWSection.Items.Add(CStr(i + 1))
        Next i
        ' Show the haul distance limits, in feet, between short and medium and between medium and
        ' long.
        lblShortMedium.Text = "< " & Trim(CStr(Model.SMThreshold)) & " ft >"
        lblMediumLong.Text = "< " & Trim(CStr(Model.MLThreshold)) & " ft >"

        ' Every dozer shares exponent -0.75 and differs only in A; doubling the haul distance
        ' multiplies dozer production by 2^-0.75, about 0.59.
        numDozer = 5 ' total number dozers
        ReDim Dozers(0 To numDozer - 1)
        Dozers(0).Type = "Dozer"
        Dozers(0).Name = "D7S"
        Dozers(0).A = 10000
        Dozers(0).B = -0.75

        Dozers(1).Type = "Dozer"
        Dozers(1).Name = "D8S"
        Dozers(1).A = 15000
        Dozers(1).B = -0.75

        Dozers(2).Type = "Dozer"
        Dozers(2).Name = "D9S"
        Dozers(2).A = 20000
        Dozers(2).B = -0.75

        Dozers(3).Type = "Dozer"
        Dozers(3).Name = "D10S"
        Dozers(3).A = 25000
        Dozers(3).B = -0.75

        Dozers(4).Type = "Dozer"
        Dozers(4).Name = "D11S"
        Dozers(4).A = 30000
        Dozers(4).B = -0.75

        For i = 0 To numDozer - 1
            ' also must determine number of each type dozers used for cost estimate
            cmbDozerType.Items.Add(Dozers(i).Name)
        Next i

        ' Scrapers use exponent -0.5, so their production falls more slowly with distance than
        ' dozers': quadrupling the distance halves it.
        numScraper = 5
        ReDim Scrapers(0 To numScraper - 1)
        Scrapers(0).Type = "Scraper"
        Scrapers(0).Name = "C611"
        Scrapers(0).A = 10000
        Scrapers(0).B = -0.5

        Scrapers(1).Type = "Scraper"
        Scrapers(1).Name = "C613"
        Scrapers(1).A = 15000
        Scrapers(1).B = -0.5

        Scrapers(2).Type = "Scraper"
        Scrapers(2).Name = "C620"
        Scrapers(2).A = 20000
        Scrapers(2).B = -0.5

        Scrapers(3).Type = "Scraper"
        Scrapers(3).Name = "C621"
        Scrapers(3).A = 25000
        Scrapers(3).B = -0.5

        Scrapers(4).Type = "Scraper"
        Scrapers(4).Name = "C631"
        Scrapers(4).A = 30000
        Scrapers(4).B = -0.5

        For i = 0 To numScraper - 1
            ' also must determine number of each type scrapers used for cost estimate
            cmbScraperType.Items.Add(Scrapers(i).Name)
        Next i

        ' Trucks have the largest A values and the steepest exponent, -0.9; at 1000 ft a T10 gives
        ' 100000 × 1000^-0.9 ≈ 199.5.
        numTruck = 5
        ReDim Trucks(0 To numTruck - 1)
        Trucks(0).Type = "Truck"
        Trucks(0).Name = "T10"
        Trucks(0).A = 100000
        Trucks(0).B = -0.9

        Trucks(1).Type = "Truck"
        Trucks(1).Name = "T20"
        Trucks(1).A = 150000
        Trucks(1).B = -0.9

        Trucks(2).Type = "Truck"
        Trucks(2).Name = "T30"
        Trucks(2).A = 200000
        Trucks(2).B = -0.9

        Trucks(3).Type = "Truck"
        Trucks(3).Name = "T40"
        Trucks(3).A = 250000
        Trucks(3).B = -0.9

        Trucks(4).Type = "Truck"
        Trucks(4).Name = "T50"
        Trucks(4).A = 300000
        Trucks(4).B = -0.9

        For i = 0 To numTruck - 1
            ' also must determine number of each type trucks used for cost estimate
            cmbTruckType.Items.Add(Trucks(i).Name)
        Next i

        ' A class whose quantity is zero or less is left untouched for that section, so its count,
        ' name, production and time stay as the model had them.
        For i = 0 To Model.numMassSection - 1
            If Model.MassSection(i).ShortQuantity > 0 Then ' calculate production and time
                ' first deal with dozers
                Model.MassSection(i).numDozer = 1 ' default to 1 dozer
                ' cmbEWSection has no selection yet, so the change event this raises returns
                ' without work; only the first pass actually changes the index.
                cmbDozerType.SelectedIndex = 0
                Model.MassSection(i).DozerName = Dozers(0).Name
                ' Worked example: ShortAHD 16 ft with D7S gives 1 × 10000 × 16^-0.75 = 10000 ×
                ' 0.125 = 1250, and a ShortQuantity of 2500 then gives ShortTime 2.
                Model.MassSection(i).ShortProd = Model.MassSection(i).numDozer * Dozers(0).A * Model.MassSection(i).ShortAHD ^ Dozers(0).B
                Model.MassSection(i).ShortTime = Model.MassSection(i).ShortQuantity / Model.MassSection(i).ShortProd
            End If

            If Model.MassSection(i).MediumQuantity > 0 Then ' calculate production and time
                ' then deal with scrapers
                Model.MassSection(i).numScraper = 1 ' default to 1 scraper
                cmbScraperType.SelectedIndex = 0
                Model.MassSection(i).ScraperName = Scrapers(0).Name
                ' With MediumAHD 100 ft, one C611 gives 10000 × 100^-0.5 = 1000.
                Model.MassSection(i).MediumProd = Model.MassSection(i).numScraper * Scrapers(0).A * Model.MassSection(i).MediumAHD ^ Scrapers(0).B
                Model.MassSection(i).MediumTime = Model.MassSection(i).MediumQuantity / Model.MassSection(i).MediumProd
            End If

            If Model.MassSection(i).LongQuantity > 0 Then ' calculate production and time
                ' then deal with trucks
                Model.MassSection(i).numTruck = 1 ' default to 1 truck
                cmbTruckType.SelectedIndex = 0
                Model.MassSection(i).TruckName = Trucks(0).Name
                Model.MassSection(i).LongProd = Model.MassSection(i).numTruck * Trucks(0).A * Model.MassSection(i).LongAHD ^ Trucks(0).B
                Model.MassSection(i).LongTime = Model.MassSection(i).LongQuantity / Model.MassSection(i).LongProd
            End If
        Next i

    End Sub

    Private Sub cmbEWSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEWSection.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is picked; every read below indexes MassSection with
        ' it.
        If cmbEWSection.SelectedIndex >= 0 Then
            txtType.Text = Model.MassSection(cmbEWSection.SelectedIndex).Type
            txtQuantity.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).Quantity, 1)
            txtAHD.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).AveHaulDist, 1)
            txtStation1.Text = StaString(Model.MassSection(cmbEWSection.SelectedIndex).Sta1, 2)
            txtStation2.Text = StaString(Model.MassSection(cmbEWSection.SelectedIndex).Sta2, 2)
            ' Only a section typed "Broken" has third and fourth stations; other types hide those
            ' boxes and their labels.
            If txtType.Text = "Broken" Then
                txtStation3.Text = StaString(Model.MassSection(cmbEWSection.SelectedIndex).Sta3, 2)
                txtStation4.Text = StaString(Model.MassSection(cmbEWSection.SelectedIndex).Sta4, 2)
                txtStation3.Visible = True
                txtStation4.Visible = True
                Label6.Visible = True
                Label7.Visible = True
            Else
                txtStation3.Visible = False
                txtStation4.Visible = False
                Label6.Visible = False
                Label7.Visible = False
            End If

            ' The segment's own models are chosen before its quantities recompute production.
            If Model.MassSection(cmbEWSection.SelectedIndex).DozerName <> "" Then cmbDozerType.SelectedItem = Model.MassSection(cmbEWSection.SelectedIndex).DozerName
            If Model.MassSection(cmbEWSection.SelectedIndex).ScraperName <> "" Then cmbScraperType.SelectedItem = Model.MassSection(cmbEWSection.SelectedIndex).ScraperName
            If Model.MassSection(cmbEWSection.SelectedIndex).TruckName <> "" Then cmbTruckType.SelectedItem = Model.MassSection(cmbEWSection.SelectedIndex).TruckName
            ' update the data in the fields
            txtShortQuantity.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).ShortQuantity, 1)
            txtShortAHD.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).ShortAHD, 1)
            txtMediumQuantity.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumQuantity, 1)
            txtMediumAHD.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumAHD, 1)
            txtLongQuantity.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongQuantity, 1)
            txtLongAHD.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongAHD, 1)
        End If
    End Sub

    Private Sub cmbDozerType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDozerType.SelectedIndexChanged
        ' Type changes raised during Load come before any section is picked and stop here; a
        ' section with no short quantity is not recomputed.
        If cmbEWSection.SelectedIndex >= 0 Then
            ' recalculate the productivity and time
            If Model.MassSection(cmbEWSection.SelectedIndex).ShortQuantity > 0 Then
                UpdateShort()
            End If
        End If
    End Sub

    Private Sub txtNumDozer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumDozer.TextChanged
        If cmbEWSection.SelectedIndex >= 0 Then
            ' recalculate the productivity and time
            If Model.MassSection(cmbEWSection.SelectedIndex).ShortQuantity > 0 Then
                Dim enteredDozers As Integer
                ' Text that is not a whole number, including an empty box, leaves the stored count
                ' unchanged; UpdateShort then raises any count of zero or less to 1.
                If Integer.TryParse(txtNumDozer.Text, enteredDozers) Then
                    Model.MassSection(cmbEWSection.SelectedIndex).numDozer = enteredDozers
                End If
                UpdateShort()
            End If
        End If
    End Sub

    Private Sub cmbScraperType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScraperType.SelectedIndexChanged
        If cmbEWSection.SelectedIndex >= 0 Then
            ' recalculate the productivity and time
            If Model.MassSection(cmbEWSection.SelectedIndex).MediumQuantity > 0 Then
                ' Keeps the count at least 1; writing "1" raises txtNumScraper_TextChanged, which
                ' parses 1 and recomputes the same values.
                If Model.MassSection(cmbEWSection.SelectedIndex).numScraper <= 0 Then
                    txtNumScraper.Text = "1"
                    Model.MassSection(cmbEWSection.SelectedIndex).numScraper = 1
                End If
                ' Stored so that selecting this section again restores the chosen scraper in the
                ' combo.
                Model.MassSection(cmbEWSection.SelectedIndex).ScraperName = cmbScraperType.SelectedItem
                ' Same formula as Load but with the combo's model and the section's count; three
                ' C613 at 100 ft give 15000 × 3 × 0.1 = 4500.
                Model.MassSection(cmbEWSection.SelectedIndex).MediumProd = Scrapers(cmbScraperType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numScraper * Model.MassSection(cmbEWSection.SelectedIndex).MediumAHD ^ Scrapers(cmbScraperType.SelectedIndex).B
                Model.MassSection(cmbEWSection.SelectedIndex).MediumTime = Model.MassSection(cmbEWSection.SelectedIndex).MediumQuantity / Model.MassSection(cmbEWSection.SelectedIndex).MediumProd
                txtMediumProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumProd, 1)
                txtMediumTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumTime, 1)
            End If
        End If
    End Sub

    Private Sub txtNumScraper_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumScraper.TextChanged
        If cmbEWSection.SelectedIndex >= 0 Then
            ' recalculate the productivity and time
            If Model.MassSection(cmbEWSection.SelectedIndex).MediumQuantity > 0 Then
                Dim enteredScrapers As Integer
                ' An unparsable entry keeps the previous count, and the check below then raises
                ' zero or negative counts to 1.
                If Integer.TryParse(txtNumScraper.Text, enteredScrapers) Then Model.MassSection(cmbEWSection.SelectedIndex).numScraper = enteredScrapers
                If Model.MassSection(cmbEWSection.SelectedIndex).numScraper <= 0 Then
                    txtNumScraper.Text = "1"
                    Model.MassSection(cmbEWSection.SelectedIndex).numScraper = 1
                End If
                Model.MassSection(cmbEWSection.SelectedIndex).MediumProd = Scrapers(cmbScraperType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numScraper * Model.MassSection(cmbEWSection.SelectedIndex).MediumAHD ^ Scrapers(cmbScraperType.SelectedIndex).B
                Model.MassSection(cmbEWSection.SelectedIndex).MediumTime = Model.MassSection(cmbEWSection.SelectedIndex).MediumQuantity / Model.MassSection(cmbEWSection.SelectedIndex).MediumProd
                txtMediumProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumProd, 1)
                txtMediumTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumTime, 1)
            End If
        End If
    End Sub

    Private Sub cmbTruckType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTruckType.SelectedIndexChanged
        If cmbEWSection.SelectedIndex >= 0 Then
            ' recalculate the productivity and time
            If Model.MassSection(cmbEWSection.SelectedIndex).LongQuantity > 0 Then
                ' Keeps the truck count at least 1; the "1" written here re-raises
                ' txtNumTruck_TextChanged, which recomputes with that count.
                If Model.MassSection(cmbEWSection.SelectedIndex).numTruck <= 0 Then
                    txtNumTruck.Text = "1"
                    Model.MassSection(cmbEWSection.SelectedIndex).numTruck = 1
                End If
                Model.MassSection(cmbEWSection.SelectedIndex).TruckName = cmbTruckType.SelectedItem
                ' Two T20 at 1000 ft give 150000 × 2 × 1000^-0.9 ≈ 598.6.
                Model.MassSection(cmbEWSection.SelectedIndex).LongProd = Trucks(cmbTruckType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numTruck * Model.MassSection(cmbEWSection.SelectedIndex).LongAHD ^ Trucks(cmbTruckType.SelectedIndex).B
                Model.MassSection(cmbEWSection.SelectedIndex).LongTime = Model.MassSection(cmbEWSection.SelectedIndex).LongQuantity / Model.MassSection(cmbEWSection.SelectedIndex).LongProd
                txtLongProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongProd, 1)
                txtLongTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongTime, 1)
            End If
        End If
    End Sub

    Private Sub txtNumTruck_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumTruck.TextChanged
        If cmbEWSection.SelectedIndex >= 0 Then
            ' recalculate the productivity and time
            If Model.MassSection(cmbEWSection.SelectedIndex).LongQuantity > 0 Then
                Dim enteredTrucks As Integer
                ' An unparsable entry keeps the previous truck count before the clamp below.
                If Integer.TryParse(txtNumTruck.Text, enteredTrucks) Then Model.MassSection(cmbEWSection.SelectedIndex).numTruck = enteredTrucks
                If Model.MassSection(cmbEWSection.SelectedIndex).numTruck <= 0 Then
                    txtNumTruck.Text = "1"
                    Model.MassSection(cmbEWSection.SelectedIndex).numTruck = 1
                End If
                Model.MassSection(cmbEWSection.SelectedIndex).LongProd = Trucks(cmbTruckType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numTruck * Model.MassSection(cmbEWSection.SelectedIndex).LongAHD ^ Trucks(cmbTruckType.SelectedIndex).B
                Model.MassSection(cmbEWSection.SelectedIndex).LongTime = Model.MassSection(cmbEWSection.SelectedIndex).LongQuantity / Model.MassSection(cmbEWSection.SelectedIndex).LongProd
                txtLongProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongProd, 1)
                txtLongTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongTime, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the selected section's dozer production and time from its stored ShortQuantity
    ''' and ShortAHD, the dozer combo's model and the section's count, then shows both rounded. It
    ''' needs a selected section and a selected dozer type, since both indexes are used directly.
    ''' </summary>
    Private Sub UpdateShort()
        If Model.MassSection(cmbEWSection.SelectedIndex).numDozer <= 0 Then
            ' Writing "1" re-raises txtNumDozer_TextChanged, which parses 1 and calls this method
            ' again; the count is then 1, so the re-entry stops after one level.
            txtNumDozer.Text = "1"
            Model.MassSection(cmbEWSection.SelectedIndex).numDozer = 1
        End If
        Model.MassSection(cmbEWSection.SelectedIndex).DozerName = cmbDozerType.SelectedItem
        Model.MassSection(cmbEWSection.SelectedIndex).ShortProd = Dozers(cmbDozerType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numDozer * Model.MassSection(cmbEWSection.SelectedIndex).ShortAHD ^ Dozers(cmbDozerType.SelectedIndex).B
        ' Time is only recomputed for positive production; otherwise the previous ShortTime stays
        ' and is what gets shown.
        If Model.MassSection(cmbEWSection.SelectedIndex).ShortProd > 0 Then
            Model.MassSection(cmbEWSection.SelectedIndex).ShortTime = Model.MassSection(cmbEWSection.SelectedIndex).ShortQuantity / Model.MassSection(cmbEWSection.SelectedIndex).ShortProd
        End If
        txtShortProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).ShortProd, 1)
        txtShortTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).ShortTime, 1)
    End Sub

    ''' <summary>
    ''' Scraper counterpart of UpdateShort, called from the medium quantity handler; it matches the
    ''' scraper handlers' inline computation apart from the positive-production check.
    ''' </summary>
    Private Sub UpdateMedium()
        If Model.MassSection(cmbEWSection.SelectedIndex).numScraper <= 0 Then
            txtNumScraper.Text = "1"
            Model.MassSection(cmbEWSection.SelectedIndex).numScraper = 1
        End If
        Model.MassSection(cmbEWSection.SelectedIndex).ScraperName = cmbScraperType.SelectedItem
        Model.MassSection(cmbEWSection.SelectedIndex).MediumProd = Scrapers(cmbScraperType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numScraper * Model.MassSection(cmbEWSection.SelectedIndex).MediumAHD ^ Scrapers(cmbScraperType.SelectedIndex).B
        If Model.MassSection(cmbEWSection.SelectedIndex).MediumProd > 0 Then
            Model.MassSection(cmbEWSection.SelectedIndex).MediumTime = Model.MassSection(cmbEWSection.SelectedIndex).MediumQuantity / Model.MassSection(cmbEWSection.SelectedIndex).MediumProd
        End If
        txtMediumProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumProd, 1)
        txtMediumTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).MediumTime, 1)
    End Sub

    ''' <summary>
    ''' Truck counterpart of UpdateShort, called from the long quantity handler.
    ''' </summary>
    Private Sub UpdateLong()
        If Model.MassSection(cmbEWSection.SelectedIndex).numTruck <= 0 Then
            txtNumTruck.Text = "1"
            Model.MassSection(cmbEWSection.SelectedIndex).numTruck = 1
        End If
        Model.MassSection(cmbEWSection.SelectedIndex).TruckName = cmbTruckType.SelectedItem
        Model.MassSection(cmbEWSection.SelectedIndex).LongProd = Trucks(cmbTruckType.SelectedIndex).A * Model.MassSection(cmbEWSection.SelectedIndex).numTruck * Model.MassSection(cmbEWSection.SelectedIndex).LongAHD ^ Trucks(cmbTruckType.SelectedIndex).B
        If Model.MassSection(cmbEWSection.SelectedIndex).LongProd > 0 Then
            Model.MassSection(cmbEWSection.SelectedIndex).LongTime = Model.MassSection(cmbEWSection.SelectedIndex).LongQuantity / Model.MassSection(cmbEWSection.SelectedIndex).LongProd
        End If
        txtLongProd.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongProd, 1)
        txtLongTime.Text = RString(Model.MassSection(cmbEWSection.SelectedIndex).LongTime, 1)
    End Sub

    Private Sub txtShortQuantity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtShortQuantity.TextChanged
        ' The text is converted to a number for this comparison, so "0.0" also counts as zero. The
        ' recompute uses the quantity stored in the model, not the typed text.
        If txtShortQuantity.Text = 0 Then ' blank out production and time
            txtShortProd.Text = ""
            txtShortTime.Text = ""
        Else
            UpdateShort()
        End If
    End Sub

    Private Sub txtMediumQuantity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMediumQuantity.TextChanged
        ' Same zero test as the short quantity; any non-zero value recomputes scraper production
        ' from the stored MediumQuantity.
        If txtMediumQuantity.Text = 0 Then ' blank out production and time
            txtMediumProd.Text = ""
            txtMediumTime.Text = ""
        Else
            UpdateMedium()
        End If
    End Sub

    Private Sub txtLongQuantity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLongQuantity.TextChanged
        ' Same zero test; any non-zero value recomputes truck production from the stored
        ' LongQuantity.
        If txtLongQuantity.Text = 0 Then ' blank out production and time
            txtLongProd.Text = ""
            txtLongTime.Text = ""
        Else
            UpdateLong()
        End If
    End Sub
End Class
