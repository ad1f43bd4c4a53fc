<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEarthwork
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbEWSection = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.txtAHD = New System.Windows.Forms.TextBox
        Me.txtStation1 = New System.Windows.Forms.TextBox
        Me.txtStation2 = New System.Windows.Forms.TextBox
        Me.txtStation3 = New System.Windows.Forms.TextBox
        Me.txtStation4 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtType = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblShortMedium = New System.Windows.Forms.Label
        Me.lblMediumLong = New System.Windows.Forms.Label
        Me.txtShortQuantity = New System.Windows.Forms.TextBox
        Me.txtShortAHD = New System.Windows.Forms.TextBox
        Me.txtMediumQuantity = New System.Windows.Forms.TextBox
        Me.txtMediumAHD = New System.Windows.Forms.TextBox
        Me.txtLongQuantity = New System.Windows.Forms.TextBox
        Me.txtLongAHD = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbDozerType = New System.Windows.Forms.ComboBox
        Me.cmbScraperType = New System.Windows.Forms.ComboBox
        Me.txtNumDozer = New System.Windows.Forms.TextBox
        Me.txtNumScraper = New System.Windows.Forms.TextBox
        Me.cmbTruckType = New System.Windows.Forms.ComboBox
        Me.txtNumTruck = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtShortProd = New System.Windows.Forms.TextBox
        Me.txtShortTime = New System.Windows.Forms.TextBox
        Me.txtMediumProd = New System.Windows.Forms.TextBox
        Me.txtMediumTime = New System.Windows.Forms.TextBox
        Me.txtLongProd = New System.Windows.Forms.TextBox
        Me.txtLongTime = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmbEWSection
        '
        Me.cmbEWSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEWSection.FormattingEnabled = True
        Me.cmbEWSection.Location = New System.Drawing.Point(90, 12)
        Me.cmbEWSection.Name = "cmbEWSection"
        Me.cmbEWSection.Size = New System.Drawing.Size(62, 28)
        Me.cmbEWSection.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Segment"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Quantity"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(224, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "AHD"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Station 1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 20)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Station 2"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(224, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Station 3"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(224, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 20)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Station 4"
        '
        'txtQuantity
        '
        Me.txtQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuantity.Location = New System.Drawing.Point(90, 51)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(95, 26)
        Me.txtQuantity.TabIndex = 8
        Me.txtQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAHD
        '
        Me.txtAHD.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAHD.Location = New System.Drawing.Point(319, 51)
        Me.txtAHD.Name = "txtAHD"
        Me.txtAHD.Size = New System.Drawing.Size(95, 26)
        Me.txtAHD.TabIndex = 9
        Me.txtAHD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStation1
        '
        Me.txtStation1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStation1.Location = New System.Drawing.Point(90, 86)
        Me.txtStation1.Name = "txtStation1"
        Me.txtStation1.Size = New System.Drawing.Size(95, 26)
        Me.txtStation1.TabIndex = 10
        Me.txtStation1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStation2
        '
        Me.txtStation2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStation2.Location = New System.Drawing.Point(90, 128)
        Me.txtStation2.Name = "txtStation2"
        Me.txtStation2.Size = New System.Drawing.Size(95, 26)
        Me.txtStation2.TabIndex = 11
        Me.txtStation2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStation3
        '
        Me.txtStation3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStation3.Location = New System.Drawing.Point(319, 86)
        Me.txtStation3.Name = "txtStation3"
        Me.txtStation3.Size = New System.Drawing.Size(95, 26)
        Me.txtStation3.TabIndex = 12
        Me.txtStation3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStation4
        '
        Me.txtStation4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStation4.Location = New System.Drawing.Point(319, 125)
        Me.txtStation4.Name = "txtStation4"
        Me.txtStation4.Size = New System.Drawing.Size(95, 26)
        Me.txtStation4.TabIndex = 13
        Me.txtStation4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(224, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(43, 20)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Type"
        '
        'txtType
        '
        Me.txtType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtType.Location = New System.Drawing.Point(319, 12)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(95, 26)
        Me.txtType.TabIndex = 15
        Me.txtType.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(90, 173)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 20)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Short"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(231, 173)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 20)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Medium"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(387, 173)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(45, 20)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Long"
        '
        'lblShortMedium
        '
        Me.lblShortMedium.AutoSize = True
        Me.lblShortMedium.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShortMedium.Location = New System.Drawing.Point(154, 173)
        Me.lblShortMedium.Name = "lblShortMedium"
        Me.lblShortMedium.Size = New System.Drawing.Size(76, 20)
        Me.lblShortMedium.TabIndex = 19
        Me.lblShortMedium.Text = "< 300 ft >"
        '
        'lblMediumLong
        '
        Me.lblMediumLong.AutoSize = True
        Me.lblMediumLong.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMediumLong.Location = New System.Drawing.Point(303, 173)
        Me.lblMediumLong.Name = "lblMediumLong"
        Me.lblMediumLong.Size = New System.Drawing.Size(85, 20)
        Me.lblMediumLong.TabIndex = 20
        Me.lblMediumLong.Text = "< 5000 ft >"
        '
        'txtShortQuantity
        '
        Me.txtShortQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShortQuantity.Location = New System.Drawing.Point(69, 196)
        Me.txtShortQuantity.Name = "txtShortQuantity"
        Me.txtShortQuantity.Size = New System.Drawing.Size(95, 26)
        Me.txtShortQuantity.TabIndex = 21
        Me.txtShortQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtShortAHD
        '
        Me.txtShortAHD.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShortAHD.Location = New System.Drawing.Point(69, 228)
        Me.txtShortAHD.Name = "txtShortAHD"
        Me.txtShortAHD.Size = New System.Drawing.Size(95, 26)
        Me.txtShortAHD.TabIndex = 22
        Me.txtShortAHD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMediumQuantity
        '
        Me.txtMediumQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMediumQuantity.Location = New System.Drawing.Point(217, 196)
        Me.txtMediumQuantity.Name = "txtMediumQuantity"
        Me.txtMediumQuantity.Size = New System.Drawing.Size(95, 26)
        Me.txtMediumQuantity.TabIndex = 23
        Me.txtMediumQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMediumAHD
        '
        Me.txtMediumAHD.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMediumAHD.Location = New System.Drawing.Point(217, 228)
        Me.txtMediumAHD.Name = "txtMediumAHD"
        Me.txtMediumAHD.Size = New System.Drawing.Size(95, 26)
        Me.txtMediumAHD.TabIndex = 24
        Me.txtMediumAHD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLongQuantity
        '
        Me.txtLongQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLongQuantity.Location = New System.Drawing.Point(363, 196)
        Me.txtLongQuantity.Name = "txtLongQuantity"
        Me.txtLongQuantity.Size = New System.Drawing.Size(95, 26)
        Me.txtLongQuantity.TabIndex = 25
        Me.txtLongQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLongAHD
        '
        Me.txtLongAHD.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLongAHD.Location = New System.Drawing.Point(363, 228)
        Me.txtLongAHD.Name = "txtLongAHD"
        Me.txtLongAHD.Size = New System.Drawing.Size(95, 26)
        Me.txtLongAHD.TabIndex = 26
        Me.txtLongAHD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(16, 199)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 20)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "CY"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(10, 231)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 20)
        Me.Label13.TabIndex = 28
        Me.Label13.Text = "Dist"
        '
        'cmbDozerType
        '
        Me.cmbDozerType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDozerType.FormattingEnabled = True
        Me.cmbDozerType.Location = New System.Drawing.Point(69, 260)
        Me.cmbDozerType.Name = "cmbDozerType"
        Me.cmbDozerType.Size = New System.Drawing.Size(62, 28)
        Me.cmbDozerType.TabIndex = 29
        '
        'cmbScraperType
        '
        Me.cmbScraperType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbScraperType.FormattingEnabled = True
        Me.cmbScraperType.Location = New System.Drawing.Point(217, 260)
        Me.cmbScraperType.Name = "cmbScraperType"
        Me.cmbScraperType.Size = New System.Drawing.Size(62, 28)
        Me.cmbScraperType.TabIndex = 31
        '
        'txtNumDozer
        '
        Me.txtNumDozer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumDozer.Location = New System.Drawing.Point(137, 260)
        Me.txtNumDozer.Name = "txtNumDozer"
        Me.txtNumDozer.Size = New System.Drawing.Size(27, 26)
        Me.txtNumDozer.TabIndex = 30
        Me.txtNumDozer.Text = "1"
        Me.txtNumDozer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNumScraper
        '
        Me.txtNumScraper.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumScraper.Location = New System.Drawing.Point(285, 260)
        Me.txtNumScraper.Name = "txtNumScraper"
        Me.txtNumScraper.Size = New System.Drawing.Size(27, 26)
        Me.txtNumScraper.TabIndex = 32
        Me.txtNumScraper.Text = "1"
        Me.txtNumScraper.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbTruckType
        '
        Me.cmbTruckType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTruckType.FormattingEnabled = True
        Me.cmbTruckType.Location = New System.Drawing.Point(363, 258)
        Me.cmbTruckType.Name = "cmbTruckType"
        Me.cmbTruckType.Size = New System.Drawing.Size(62, 28)
        Me.cmbTruckType.TabIndex = 33
        '
        'txtNumTruck
        '
        Me.txtNumTruck.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumTruck.Location = New System.Drawing.Point(431, 258)
        Me.txtNumTruck.Name = "txtNumTruck"
        Me.txtNumTruck.Size = New System.Drawing.Size(27, 26)
        Me.txtNumTruck.TabIndex = 34
        Me.txtNumTruck.Text = "1"
        Me.txtNumTruck.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(10, 297)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(42, 20)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Prod"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(5, 327)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(43, 20)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "Time"
        '
        'txtShortProd
        '
        Me.txtShortProd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShortProd.Location = New System.Drawing.Point(69, 297)
        Me.txtShortProd.Name = "txtShortProd"
        Me.txtShortProd.Size = New System.Drawing.Size(95, 26)
        Me.txtShortProd.TabIndex = 37
        Me.txtShortProd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtShortTime
        '
        Me.txtShortTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShortTime.Location = New System.Drawing.Point(69, 329)
        Me.txtShortTime.Name = "txtShortTime"
        Me.txtShortTime.Size = New System.Drawing.Size(95, 26)
        Me.txtShortTime.TabIndex = 38
        Me.txtShortTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMediumProd
        '
        Me.txtMediumProd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMediumProd.Location = New System.Drawing.Point(217, 297)
        Me.txtMediumProd.Name = "txtMediumProd"
        Me.txtMediumProd.Size = New System.Drawing.Size(95, 26)
        Me.txtMediumProd.TabIndex = 39
        Me.txtMediumProd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMediumTime
        '
        Me.txtMediumTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMediumTime.Location = New System.Drawing.Point(217, 329)
        Me.txtMediumTime.Name = "txtMediumTime"
        Me.txtMediumTime.Size = New System.Drawing.Size(95, 26)
        Me.txtMediumTime.TabIndex = 40
        Me.txtMediumTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLongProd
        '
        Me.txtLongProd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLongProd.Location = New System.Drawing.Point(363, 297)
        Me.txtLongProd.Name = "txtLongProd"
        Me.txtLongProd.Size = New System.Drawing.Size(95, 26)
        Me.txtLongProd.TabIndex = 41
        Me.txtLongProd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLongTime
        '
        Me.txtLongTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLongTime.Location = New System.Drawing.Point(363, 329)
        Me.txtLongTime.Name = "txtLongTime"
        Me.txtLongTime.Size = New System.Drawing.Size(95, 26)
        Me.txtLongTime.TabIndex = 42
        Me.txtLongTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(214, 365)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(82, 27)
        Me.cmdOK.TabIndex = 43
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmEarthwork
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 400)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtLongTime)
        Me.Controls.Add(Me.txtLongProd)
        Me.Controls.Add(Me.txtMediumTime)
        Me.Controls.Add(Me.txtMediumProd)
        Me.Controls.Add(Me.txtShortTime)
        Me.Controls.Add(Me.txtShortProd)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtNumTruck)
        Me.Controls.Add(Me.cmbTruckType)
        Me.Controls.Add(Me.txtNumScraper)
        Me.Controls.Add(Me.txtNumDozer)
        Me.Controls.Add(Me.cmbScraperType)
        Me.Controls.Add(Me.cmbDozerType)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtLongAHD)
        Me.Controls.Add(Me.txtLongQuantity)
        Me.Controls.Add(Me.txtMediumAHD)
        Me.Controls.Add(Me.txtMediumQuantity)
        Me.Controls.Add(Me.txtShortAHD)
        Me.Controls.Add(Me.txtShortQuantity)
        Me.Controls.Add(Me.lblMediumLong)
        Me.Controls.Add(Me.lblShortMedium)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtType)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtStation4)
        Me.Controls.Add(Me.txtStation3)
        Me.Controls.Add(Me.txtStation2)
        Me.Controls.Add(Me.txtStation1)
        Me.Controls.Add(Me.txtAHD)
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbEWSection)
        Me.Name = "frmEarthwork"
        Me.Text = "Earthwork Crew Design"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbEWSection As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtAHD As System.Windows.Forms.TextBox
    Friend WithEvents txtStation1 As System.Windows.Forms.TextBox
    Friend WithEvents txtStation2 As System.Windows.Forms.TextBox
    Friend WithEvents txtStation3 As System.Windows.Forms.TextBox
    Friend WithEvents txtStation4 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblShortMedium As System.Windows.Forms.Label
    Friend WithEvents lblMediumLong As System.Windows.Forms.Label
    Friend WithEvents txtShortQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtShortAHD As System.Windows.Forms.TextBox
    Friend WithEvents txtMediumQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtMediumAHD As System.Windows.Forms.TextBox
    Friend WithEvents txtLongQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtLongAHD As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbDozerType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbScraperType As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumDozer As System.Windows.Forms.TextBox
    Friend WithEvents txtNumScraper As System.Windows.Forms.TextBox
    Friend WithEvents cmbTruckType As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumTruck As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtShortProd As System.Windows.Forms.TextBox
    Friend WithEvents txtShortTime As System.Windows.Forms.TextBox
    Friend WithEvents txtMediumProd As System.Windows.Forms.TextBox
    Friend WithEvents txtMediumTime As System.Windows.Forms.TextBox
    Friend WithEvents txtLongProd As System.Windows.Forms.TextBox
    Friend WithEvents txtLongTime As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
