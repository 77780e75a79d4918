<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.BtnMulai = New System.Windows.Forms.Button()
        Me.BG1 = New System.ComponentModel.BackgroundWorker()
        Me.BGProses = New System.ComponentModel.BackgroundWorker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblKredit = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtName = New System.Windows.Forms.TextBox()
        Me.TxtNS = New System.Windows.Forms.TextBox()
        Me.TxtNE = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TxtDesc = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LV1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TxtHarga = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BGLogin = New System.ComponentModel.BackgroundWorker()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TxtImportLokasi = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxtLink = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.BtnSell = New System.Windows.Forms.Button()
        Me.CBNumber = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtnMulai
        '
        Me.BtnMulai.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnMulai.Location = New System.Drawing.Point(9, 635)
        Me.BtnMulai.Name = "BtnMulai"
        Me.BtnMulai.Size = New System.Drawing.Size(136, 48)
        Me.BtnMulai.TabIndex = 0
        Me.BtnMulai.Text = "Auto Upload&&Sell"
        Me.BtnMulai.UseVisualStyleBackColor = True
        '
        'BG1
        '
        '
        'BGProses
        '
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 616)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Kredit :"
        Me.Label1.Visible = False
        '
        'LblKredit
        '
        Me.LblKredit.AutoSize = True
        Me.LblKredit.Location = New System.Drawing.Point(81, 617)
        Me.LblKredit.Name = "LblKredit"
        Me.LblKredit.Size = New System.Drawing.Size(13, 13)
        Me.LblKredit.TabIndex = 2
        Me.LblKredit.Text = "0"
        Me.LblKredit.Visible = False
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(0, -1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(146, 38)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Open Chrome"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(149, -1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(146, 38)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Donation"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Name :"
        '
        'TxtName
        '
        Me.TxtName.Location = New System.Drawing.Point(58, 44)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(233, 20)
        Me.TxtName.TabIndex = 6
        Me.TxtName.Text = "Sample Gallery"
        '
        'TxtNS
        '
        Me.TxtNS.Location = New System.Drawing.Point(108, 71)
        Me.TxtNS.Name = "TxtNS"
        Me.TxtNS.Size = New System.Drawing.Size(37, 20)
        Me.TxtNS.TabIndex = 8
        '
        'TxtNE
        '
        Me.TxtNE.Location = New System.Drawing.Point(221, 71)
        Me.TxtNE.Name = "TxtNE"
        Me.TxtNE.Size = New System.Drawing.Size(37, 20)
        Me.TxtNE.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(151, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "End Number :"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(13, 223)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox1.TabIndex = 11
        Me.CheckBox1.Text = "Polygon"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TxtDesc
        '
        Me.TxtDesc.Location = New System.Drawing.Point(91, 102)
        Me.TxtDesc.Multiline = True
        Me.TxtDesc.Name = "TxtDesc"
        Me.TxtDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDesc.Size = New System.Drawing.Size(200, 59)
        Me.TxtDesc.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Description :"
        '
        'LV1
        '
        Me.LV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.LV1.FullRowSelect = True
        Me.LV1.GridLines = True
        Me.LV1.Location = New System.Drawing.Point(12, 250)
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(279, 379)
        Me.LV1.TabIndex = 464
        Me.LV1.UseCompatibleStateImageBehavior = False
        Me.LV1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "No."
        Me.ColumnHeader1.Width = 33
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "File Name"
        Me.ColumnHeader3.Width = 250
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Location"
        '
        'TxtHarga
        '
        Me.TxtHarga.Location = New System.Drawing.Point(91, 167)
        Me.TxtHarga.Name = "TxtHarga"
        Me.TxtHarga.Size = New System.Drawing.Size(200, 20)
        Me.TxtHarga.TabIndex = 466
        Me.TxtHarga.Text = "0.001"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 167)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 13)
        Me.Label6.TabIndex = 465
        Me.Label6.Text = "Price :"
        '
        'BGLogin
        '
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(196, 217)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(95, 27)
        Me.Button3.TabIndex = 467
        Me.Button3.Text = "Load Asset"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TxtImportLokasi
        '
        Me.TxtImportLokasi.Location = New System.Drawing.Point(334, 165)
        Me.TxtImportLokasi.Name = "TxtImportLokasi"
        Me.TxtImportLokasi.Size = New System.Drawing.Size(181, 20)
        Me.TxtImportLokasi.TabIndex = 468
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 194)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 469
        Me.Label7.Text = "Link Collection:"
        '
        'TxtLink
        '
        Me.TxtLink.Location = New System.Drawing.Point(91, 191)
        Me.TxtLink.Name = "TxtLink"
        Me.TxtLink.Size = New System.Drawing.Size(201, 20)
        Me.TxtLink.TabIndex = 470
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(97, 217)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(95, 27)
        Me.Button4.TabIndex = 471
        Me.Button4.Text = "Save Setting"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'BtnSell
        '
        Me.BtnSell.Enabled = False
        Me.BtnSell.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSell.Location = New System.Drawing.Point(155, 635)
        Me.BtnSell.Name = "BtnSell"
        Me.BtnSell.Size = New System.Drawing.Size(136, 48)
        Me.BtnSell.TabIndex = 472
        Me.BtnSell.Text = "Auto SELL"
        Me.BtnSell.UseVisualStyleBackColor = True
        '
        'CBNumber
        '
        Me.CBNumber.AutoSize = True
        Me.CBNumber.Location = New System.Drawing.Point(13, 73)
        Me.CBNumber.Name = "CBNumber"
        Me.CBNumber.Size = New System.Drawing.Size(94, 17)
        Me.CBNumber.TabIndex = 473
        Me.CBNumber.Text = "Start Number :"
        Me.CBNumber.UseVisualStyleBackColor = True
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(306, 690)
        Me.Controls.Add(Me.CBNumber)
        Me.Controls.Add(Me.BtnSell)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TxtLink)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TxtImportLokasi)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TxtHarga)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LV1)
        Me.Controls.Add(Me.TxtDesc)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TxtNE)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TxtNS)
        Me.Controls.Add(Me.TxtName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LblKredit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnMulai)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form_Main"
        Me.Text = "Auto Upload OpenSea Beta"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnMulai As System.Windows.Forms.Button
    Friend WithEvents BG1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGProses As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblKredit As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtName As System.Windows.Forms.TextBox
    Friend WithEvents TxtNS As System.Windows.Forms.TextBox
    Friend WithEvents TxtNE As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TxtDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LV1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TxtHarga As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BGLogin As System.ComponentModel.BackgroundWorker
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TxtImportLokasi As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtLink As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents BtnSell As System.Windows.Forms.Button
    Friend WithEvents CBNumber As System.Windows.Forms.CheckBox

End Class
