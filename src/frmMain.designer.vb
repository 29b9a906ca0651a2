Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ChartControl1 As DevExpress.XtraCharts.ChartControl
    Friend WithEvents cmbAnno As System.Windows.Forms.ComboBox
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Private WithEvents ArcScaleBackgroundLayerComponent1 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent1 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents ArcScaleNeedleComponent1 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleComponent2 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents ArcScaleSpindleCapComponent1 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents GaugeControl1 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents Gauge1 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent2 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent3 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents ArcScaleNeedleComponent2 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent2 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents ChartControl2 As DevExpress.XtraCharts.ChartControl
    Private WithEvents LabelComponent1 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Friend WithEvents GaugeControl2 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents lblFeb As System.Windows.Forms.Label
    Friend WithEvents Gauge2 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent3 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent4 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents LabelComponent2 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Private WithEvents ArcScaleNeedleComponent3 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent3 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents GaugeControl3 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents Gauge3 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent4 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent5 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents LabelComponent3 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Private WithEvents ArcScaleNeedleComponent4 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent4 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents GaugeControl4 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents Gauge4 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent5 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent6 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents LabelComponent4 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Private WithEvents ArcScaleNeedleComponent5 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent5 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents lblMar As System.Windows.Forms.Label
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents GaugeControl6 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents Gauge6 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent7 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent8 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents LabelComponent6 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Private WithEvents ArcScaleNeedleComponent7 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent7 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents GaugeControl5 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents Gauge5 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent6 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent7 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents LabelComponent5 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Private WithEvents ArcScaleNeedleComponent6 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent6 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent
    Friend WithEvents GaugeControl7 As DevExpress.XtraGauges.Win.GaugeControl
    Friend WithEvents Gauge7 As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
    Private WithEvents ArcScaleBackgroundLayerComponent8 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleBackgroundLayerComponent
    Private WithEvents ArcScaleComponent9 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
    Private WithEvents LabelComponent7 As DevExpress.XtraGauges.Win.Base.LabelComponent
    Private WithEvents ArcScaleNeedleComponent8 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleNeedleComponent
    Private WithEvents ArcScaleSpindleCapComponent8 As DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleSpindleCapComponent

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip With {.Name = "MenuStrip1"}
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem("File")
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Exit")
        Me.StatisticheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Statistiche")
        Me.AccessiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Accessi")
        Me.EconomicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Economico")
        Me.IncassatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Incassato")
        Me.CorsiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Corsi")
        Me.RiempimentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Riempimento")
        Me.ToolStripMenuItem1.DropDownItems.Add(Me.ExitToolStripMenuItem)
        Me.StatisticheToolStripMenuItem.DropDownItems.Add(Me.AccessiToolStripMenuItem)
        Me.EconomicoToolStripMenuItem.DropDownItems.Add(Me.IncassatoToolStripMenuItem)
        Me.CorsiToolStripMenuItem.DropDownItems.Add(Me.RiempimentoToolStripMenuItem)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.StatisticheToolStripMenuItem, Me.EconomicoToolStripMenuItem, Me.CorsiToolStripMenuItem})
        Me.LblTitolo = New System.Windows.Forms.Label With {.Name = "LblTitolo", .Location = New System.Drawing.Point(10, 30), .AutoSize = True, .Font = New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold)}
        Me.cmbAnno = New System.Windows.Forms.ComboBox With {.Name = "cmbAnno", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(400, 32)}
        Me.CmbAree = New System.Windows.Forms.ComboBox With {.Name = "CmbAree", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(530, 32), .Width = 250}
        Me.DataGridView1 = New System.Windows.Forms.DataGridView With {.Name = "DataGridView1", .Bounds = New System.Drawing.Rectangle(660, 60, 600, 680), .ReadOnly = True, .AllowUserToAddRows = False, .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill}
        Me.ChartControl2 = NuovoGrafico("ChartControl2", 60)
        Me.ChartControl1 = NuovoGrafico("ChartControl1", 410)
        Me.GaugeControl1 = NuovoGauge(Me.Gauge1, Me.lblGen, "lblGen", 1)
        Me.GaugeControl2 = NuovoGauge(Me.Gauge2, Me.lblFeb, "lblFeb", 2)
        Me.GaugeControl3 = NuovoGauge(Me.Gauge3, Me.lblMar, "lblMar", 3)
        Me.GaugeControl4 = NuovoGauge(Me.Gauge4, Me.lblApr, "lblApr", 4)
        Me.GaugeControl5 = NuovoGauge(Me.Gauge5, Me.lblMag, "lblMag", 5)
        Me.GaugeControl6 = NuovoGauge(Me.Gauge6, Me.lblGiu, "lblGiu", 6)
        Me.GaugeControl7 = NuovoGauge(Me.Gauge7, Me.lblLug, "lblLug", 7)
        Me.GaugeControl8 = NuovoGauge(Me.Gauge8, Me.lblAgo, "lblAgo", 8)
        Me.GaugeControl9 = NuovoGauge(Me.Gauge9, Me.lblSet, "lblSet", 9)
        Me.GaugeControl10 = NuovoGauge(Me.Gauge10, Me.lblOtt, "lblOtt", 10)
        Me.GaugeControl11 = NuovoGauge(Me.Gauge11, Me.lblNov, "lblNov", 11)
        Me.GaugeControl12 = NuovoGauge(Me.Gauge12, Me.lblDic, "lblDic", 12)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.MenuStrip1, Me.LblTitolo, Me.cmbAnno, Me.CmbAree, Me.DataGridView1, Me.ChartControl1, Me.ChartControl2})
        Me.MainMenuStrip = Me.MenuStrip1
        Me.ClientSize = New System.Drawing.Size(1270, 750)
        Me.Name = "frmMain"
        Me.Text = "Dashboard"
    End Sub

    ' Month N's dial in row (N - 1) \ 4 and column (N - 1) Mod 4: one scale with three ranges and
    ' one label, its month label below it.
    Private Function NuovoGauge(ByRef Gauge As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge, ByRef Etichetta As System.Windows.Forms.Label, ByVal NomeEtichetta As String, ByVal Mese As Integer) As DevExpress.XtraGauges.Win.GaugeControl
        Dim Controllo As New DevExpress.XtraGauges.Win.GaugeControl With {.Name = "GaugeControl" & Mese, .Bounds = New System.Drawing.Rectangle(10 + ((Mese - 1) Mod 4) * 160, 60 + ((Mese - 1) \ 4) * 230, 150, 160)}
        Dim Scala As New DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleComponent
        For i As Integer = 1 To 3
            Scala.Ranges.Add(New DevExpress.XtraGauges.Win.Gauges.Circular.ArcScaleRange)
        Next
        Gauge = New DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge
        Gauge.Scales.Add(Scala)
        Gauge.Labels.Add(New DevExpress.XtraGauges.Win.Base.LabelComponent)
        Controllo.Gauges.Add(Gauge)
        Etichetta = New System.Windows.Forms.Label With {.Name = NomeEtichetta, .Bounds = New System.Drawing.Rectangle(Controllo.Left, Controllo.Bottom + 2, 150, 20)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Controllo, Etichetta})
        Return Controllo
    End Function

    ' A chart with one title and one bar series on the columns Argomento and Valore.
    Private Function NuovoGrafico(ByVal Nome As String, ByVal Y As Integer) As DevExpress.XtraCharts.ChartControl
        Dim Grafico As New DevExpress.XtraCharts.ChartControl With {.Name = Nome, .Bounds = New System.Drawing.Rectangle(660, Y, 600, 340)}
        Dim Serie As New DevExpress.XtraCharts.Series With {.ArgumentDataMember = "Argomento"}
        Serie.ValueDataMembers.Add("Valore")
        Grafico.Series.Add(Serie)
        Grafico.Titles.Add(New DevExpress.XtraCharts.Title)
        Return Grafico
    End Function
End Class
