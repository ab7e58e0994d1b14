<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Me.sbuttonCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.sbSetPDFPrinter = New DevExpress.XtraEditors.SimpleButton()
        Me.cbPDFPrintername = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbPDFPrinterCurrent = New System.Windows.Forms.Label()
        Me.lbBuild = New System.Windows.Forms.Label()
        Me.rgProduct = New DevExpress.XtraEditors.RadioGroup()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.cbRelease = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cklbPDFPrinters = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.cbPDFPrintername.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rgProduct.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.cbRelease.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cklbPDFPrinters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sbuttonCancel
        '
        Me.sbuttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.sbuttonCancel.Location = New System.Drawing.Point(400, 370)
        Me.sbuttonCancel.Name = "sbuttonCancel"
        Me.sbuttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.sbuttonCancel.TabIndex = 5
        Me.sbuttonCancel.Text = "Close"
        '
        'sbSetPDFPrinter
        '
        Me.sbSetPDFPrinter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbSetPDFPrinter.Location = New System.Drawing.Point(17, 335)
        Me.sbSetPDFPrinter.Name = "sbSetPDFPrinter"
        Me.sbSetPDFPrinter.Size = New System.Drawing.Size(75, 23)
        ToolTipTitleItem1.Text = "Set Export PDF Printer"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Define the export default PDF printer for the selected product release."
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.sbSetPDFPrinter.SuperTip = SuperToolTip1
        Me.sbSetPDFPrinter.TabIndex = 4
        Me.sbSetPDFPrinter.Text = "Set"
        '
        'cbPDFPrintername
        '
        Me.cbPDFPrintername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbPDFPrintername.Location = New System.Drawing.Point(142, 297)
        Me.cbPDFPrintername.Name = "cbPDFPrintername"
        Me.cbPDFPrintername.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbPDFPrintername.Properties.DropDownRows = 10
        Me.cbPDFPrintername.Properties.Sorted = True
        Me.cbPDFPrintername.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbPDFPrintername.Size = New System.Drawing.Size(333, 20)
        ToolTipTitleItem2.Text = "Set Default PDF Printer"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Select the default PDF printer that will be used to export PDF files." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default PDF printer is shown " &
    "under the PDF settings in the PELLAREL Export dialog."
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        SuperToolTip2.Items.Add(ToolTipItem2)
        Me.cbPDFPrintername.SuperTip = SuperToolTip2
        Me.cbPDFPrintername.TabIndex = 3
        '
        'Label28
        '
        Me.Label28.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(14, 300)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(122, 13)
        Me.Label28.TabIndex = 194
        Me.Label28.Text = "Set Default PDF Printer:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 194
        Me.Label1.Text = "Current PDF Printer:"
        '
        'lbPDFPrinterCurrent
        '
        Me.lbPDFPrinterCurrent.AutoSize = True
        Me.lbPDFPrinterCurrent.Location = New System.Drawing.Point(139, 125)
        Me.lbPDFPrinterCurrent.Name = "lbPDFPrinterCurrent"
        Me.lbPDFPrinterCurrent.Size = New System.Drawing.Size(11, 13)
        Me.lbPDFPrinterCurrent.TabIndex = 194
        Me.lbPDFPrinterCurrent.Text = "."
        '
        'lbBuild
        '
        Me.lbBuild.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbBuild.AutoSize = True
        Me.lbBuild.BackColor = System.Drawing.Color.Transparent
        Me.lbBuild.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBuild.ForeColor = System.Drawing.Color.Black
        Me.lbBuild.Location = New System.Drawing.Point(12, 382)
        Me.lbBuild.Name = "lbBuild"
        Me.lbBuild.Size = New System.Drawing.Size(33, 14)
        Me.lbBuild.TabIndex = 195
        Me.lbBuild.Text = "Build:"
        Me.lbBuild.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rgProduct
        '
        Me.rgProduct.EditValue = 0
        Me.rgProduct.Location = New System.Drawing.Point(5, 33)
        Me.rgProduct.Name = "rgProduct"
        Me.rgProduct.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rgProduct.Properties.Appearance.Options.UseBackColor = True
        Me.rgProduct.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rgProduct.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "PELLAREL Drawing Manager"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "PELLAREL Xporter"), New DevExpress.XtraEditors.Controls.RadioGroupItem(2, "PELLAREL Xporter Pro")})
        Me.rgProduct.Size = New System.Drawing.Size(460, 23)
        Me.rgProduct.TabIndex = 196
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.rgProduct)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(463, 73)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Product"
        '
        'cbRelease
        '
        Me.cbRelease.Location = New System.Drawing.Point(142, 91)
        Me.cbRelease.Name = "cbRelease"
        Me.cbRelease.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbRelease.Properties.DropDownRows = 10
        Me.cbRelease.Properties.Sorted = True
        Me.cbRelease.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbRelease.Size = New System.Drawing.Size(111, 20)
        Me.cbRelease.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 194
        Me.Label2.Text = "Release:"
        '
        'cklbPDFPrinters
        '
        Me.cklbPDFPrinters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cklbPDFPrinters.CheckOnClick = True
        Me.cklbPDFPrinters.Cursor = System.Windows.Forms.Cursors.Default
        Me.cklbPDFPrinters.Location = New System.Drawing.Point(142, 152)
        Me.cklbPDFPrinters.Name = "cklbPDFPrinters"
        Me.cklbPDFPrinters.Size = New System.Drawing.Size(333, 135)
        Me.cklbPDFPrinters.SortOrder = System.Windows.Forms.SortOrder.Ascending
        ToolTipTitleItem3.Text = "Select PDF Printers"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Select the PDF printer(s) that are used to export PDF files. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The selected printe" &
    "rs are shown under the PDF settings in the PELLAREL Export dialog."
        SuperToolTip3.Items.Add(ToolTipTitleItem3)
        SuperToolTip3.Items.Add(ToolTipItem3)
        Me.cklbPDFPrinters.SuperTip = SuperToolTip3
        Me.cklbPDFPrinters.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 194
        Me.Label3.Text = "Select PDF Printers:"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(494, 405)
        Me.Controls.Add(Me.cklbPDFPrinters)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.lbBuild)
        Me.Controls.Add(Me.cbRelease)
        Me.Controls.Add(Me.cbPDFPrintername)
        Me.Controls.Add(Me.lbPDFPrinterCurrent)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.sbuttonCancel)
        Me.Controls.Add(Me.sbSetPDFPrinter)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.LookAndFeel.SkinName = "Black"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(510, 443)
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Set Export PDF Printer"
        CType(Me.cbPDFPrintername.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rgProduct.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.cbRelease.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cklbPDFPrinters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sbuttonCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbSetPDFPrinter As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cbPDFPrintername As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbPDFPrinterCurrent As System.Windows.Forms.Label
    Friend WithEvents lbBuild As System.Windows.Forms.Label
    Friend WithEvents rgProduct As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbRelease As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cklbPDFPrinters As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
