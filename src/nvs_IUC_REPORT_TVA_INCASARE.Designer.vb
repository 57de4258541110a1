<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class nvs_IUC_REPORT_TVA_INCASARE
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(nvs_IUC_REPORT_TVA_INCASARE))
        Me.CrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.dtpDataPrintarii = New System.Windows.Forms.DateTimePicker
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboPartener = New nvsCTRL20.nvs_ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtpPanaLa = New System.Windows.Forms.DateTimePicker
        Me.dtpDela = New System.Windows.Forms.DateTimePicker
        Me.cbutInchidere = New System.Windows.Forms.Button
        Me.cbutVizualizare = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrystalReportViewer1
        '
        Me.CrystalReportViewer1.ActiveViewIndex = -1
        Me.CrystalReportViewer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CrystalReportViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CrystalReportViewer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CrystalReportViewer1.Location = New System.Drawing.Point(3, 86)
        Me.CrystalReportViewer1.Name = "CrystalReportViewer1"
        Me.CrystalReportViewer1.SelectionFormula = ""
        Me.CrystalReportViewer1.Size = New System.Drawing.Size(809, 353)
        Me.CrystalReportViewer1.TabIndex = 0
        Me.CrystalReportViewer1.ViewTimeSelectionFormula = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.dtpDataPrintarii)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboPartener)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dtpPanaLa)
        Me.GroupBox1.Controls.Add(Me.dtpDela)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(482, 85)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 18)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Data printarii"
        '
        'dtpDataPrintarii
        '
        Me.dtpDataPrintarii.CalendarFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDataPrintarii.CustomFormat = "dd.MMMM.yyyy"
        Me.dtpDataPrintarii.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDataPrintarii.Location = New System.Drawing.Point(109, 12)
        Me.dtpDataPrintarii.Margin = New System.Windows.Forms.Padding(1)
        Me.dtpDataPrintarii.Name = "dtpDataPrintarii"
        Me.dtpDataPrintarii.Size = New System.Drawing.Size(141, 20)
        Me.dtpDataPrintarii.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 18)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Partener"
        '
        'cboPartener
        '
        Me.cboPartener.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cboPartener.Bound = False
        Me.cboPartener.Columns = CType(0, Short)
        Me.cboPartener.DropWidth = 0
        Me.cboPartener.FirstfromListSelected = False
        Me.cboPartener.IndexPicture = CType(6, Short)
        Me.cboPartener.ItemSelected = Nothing
        Me.cboPartener.Key = "k0"
        Me.cboPartener.Location = New System.Drawing.Point(109, 59)
        Me.cboPartener.MaxDate = New Date(0)
        Me.cboPartener.MinDate = New Date(0)
        Me.cboPartener.Name = "cboPartener"
        Me.cboPartener.sBoundGroupBy = Nothing
        Me.cboPartener.sBoundId = Nothing
        Me.cboPartener.sBoundText = Nothing
        Me.cboPartener.sBoundWhere = Nothing
        Me.cboPartener.Size = New System.Drawing.Size(367, 21)
        Me.cboPartener.TabIndex = 4
        Me.cboPartener.Table_Bound = Nothing
        Me.cboPartener.TabSelectColor = System.Drawing.Color.Empty
        Me.cboPartener.Value = CType(0, Long)
        Me.cboPartener.ValueDate = New Date(0)
        Me.cboPartener.ViewType = CType(0, Short)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 18)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Perioada"
        '
        'dtpPanaLa
        '
        Me.dtpPanaLa.CalendarFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPanaLa.CustomFormat = "dd.MMMM.yyyy"
        Me.dtpPanaLa.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPanaLa.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpPanaLa.Location = New System.Drawing.Point(335, 36)
        Me.dtpPanaLa.Name = "dtpPanaLa"
        Me.dtpPanaLa.Size = New System.Drawing.Size(141, 20)
        Me.dtpPanaLa.TabIndex = 2
        '
        'dtpDela
        '
        Me.dtpDela.CalendarFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDela.CustomFormat = "dd.MMMM.yyyy"
        Me.dtpDela.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDela.Location = New System.Drawing.Point(109, 36)
        Me.dtpDela.Margin = New System.Windows.Forms.Padding(1)
        Me.dtpDela.Name = "dtpDela"
        Me.dtpDela.Size = New System.Drawing.Size(141, 20)
        Me.dtpDela.TabIndex = 1
        '
        'cbutInchidere
        '
        Me.cbutInchidere.Image = CType(resources.GetObject("cbutInchidere.Image"), System.Drawing.Image)
        Me.cbutInchidere.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cbutInchidere.Location = New System.Drawing.Point(489, 50)
        Me.cbutInchidere.Name = "cbutInchidere"
        Me.cbutInchidere.Size = New System.Drawing.Size(125, 30)
        Me.cbutInchidere.TabIndex = 3
        Me.cbutInchidere.Text = "&Inchidere"
        Me.cbutInchidere.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbutInchidere.UseVisualStyleBackColor = True
        '
        'cbutVizualizare
        '
        Me.cbutVizualizare.Image = CType(resources.GetObject("cbutVizualizare.Image"), System.Drawing.Image)
        Me.cbutVizualizare.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cbutVizualizare.Location = New System.Drawing.Point(489, 0)
        Me.cbutVizualizare.Name = "cbutVizualizare"
        Me.cbutVizualizare.Size = New System.Drawing.Size(125, 30)
        Me.cbutVizualizare.TabIndex = 2
        Me.cbutVizualizare.Text = "&Vizualizare"
        Me.cbutVizualizare.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbutVizualizare.UseVisualStyleBackColor = True
        '
        'nvs_IUC_REPORT_TVA_INCASARE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbutInchidere)
        Me.Controls.Add(Me.cbutVizualizare)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CrystalReportViewer1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "nvs_IUC_REPORT_TVA_INCASARE"
        Me.Size = New System.Drawing.Size(815, 443)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dtpDataPrintarii As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboPartener As nvsCTRL20.nvs_ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpPanaLa As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDela As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbutVizualizare As System.Windows.Forms.Button
    Friend WithEvents cbutInchidere As System.Windows.Forms.Button

End Class
