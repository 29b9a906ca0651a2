' Stand-in for the DevExpress chart and gauge controls (XtraCharts, XtraGauges), which no registry
' serves: only the types that BWDashboard declares and the members that its code calls. The controls
' paint for real: a gauge its scale, ranges, needle and label; a chart its title and one bar per row.
Namespace DevExpress

    ' A part of a control: a change to it repaints the control that shows it.
    Public Class Element
        ''' <summary>
        ''' A parent that is neither an Element nor a Control gets no repaint here.
        ''' </summary>
        Friend Parent As Object

        Friend Sub Changed()
            If TypeOf Parent Is Element Then
                DirectCast(Parent, Element).Changed()
            ElseIf TypeOf Parent Is Control Then
                DirectCast(Parent, Control).Invalidate()
            End If
        End Sub
    End Class

    Public Class ElementCollection(Of T As Element)
        Inherits ObjectModel.Collection(Of T)
        Private ReadOnly Owner As Object

        Friend Sub New(ByVal Owner As Object)
            Me.Owner = Owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            item.Parent = Owner
            MyBase.InsertItem(index, item)
            item.Changed()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGauges.Win

    Public Class GaugeControl
        Inherits Control
        Public ReadOnly Gauges As New ElementCollection(Of Gauges.Circular.CircularGauge)(Me)

        Public Sub New()
            DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each Gauge In Gauges
                Gauge.Paint(e.Graphics, ClientRectangle, Font)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGauges.Win.Base

    Public Class LabelComponent
        Inherits Element
        Private _Text As String = ""

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
                Changed()
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraGauges.Win.Gauges.Circular

    Public Class CircularGauge
        Inherits Element
        Public ReadOnly Scales As New ElementCollection(Of ArcScaleComponent)(Me)
        Public ReadOnly Labels As New ElementCollection(Of Base.LabelComponent)(Me)

        ' The dial sweeps 270 degrees clockwise from the lower left, 0 to MaxValue.
        Friend Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Font As Font)
            Dim Side As Integer = Math.Min(Bounds.Width, Bounds.Height) - 20
            If Side <= 0 OrElse Scales.Count = 0 Then Exit Sub
            Dim Dial As New Rectangle(Bounds.Left + (Bounds.Width - Side) \ 2, Bounds.Top + 10, Side, Side)
            Dim Scala As ArcScaleComponent = Scales(0)
            Dim Massimo As Single = If(Scala.MaxValue > 0, Scala.MaxValue, 1)
            Dim Colori() As Color = {Color.LimeGreen, Color.Gold, Color.Red}
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawArc(New Pen(Color.Gray, 2), Dial, 135, 270)
            ' Only the first scale and at most its first three ranges are drawn, in fixed green,
            ' gold and red. The real XtraGauges circular gauge draws every scale and every range,
            ' each in the colours set on it.
            For i As Integer = 0 To Math.Min(Scala.Ranges.Count, 3) - 1
                Dim Da As Single = Math.Max(0, Math.Min(Scala.Ranges(i).StartValue, Massimo))
                Dim A As Single = Math.Max(Da, Math.Min(Scala.Ranges(i).EndValue, Massimo))
                g.DrawArc(New Pen(Colori(i), 6), Rectangle.Inflate(Dial, -6, -6), 135 + 270 * Da / Massimo, 270 * (A - Da) / Massimo)
            Next
            Dim Centro As New PointF(Dial.Left + Side / 2.0F, Dial.Top + Side / 2.0F)
            Dim Angolo As Double = (135 + 270 * Math.Max(0, Math.Min(Scala.Value, Massimo)) / Massimo) * Math.PI / 180
            g.DrawLine(New Pen(Color.DarkRed, 3), Centro, New PointF(Centro.X + CSng(Math.Cos(Angolo) * Side * 0.4), Centro.Y + CSng(Math.Sin(Angolo) * Side * 0.4)))
            g.FillEllipse(Brushes.Black, Centro.X - 5, Centro.Y - 5, 10, 10)
            g.DrawString("0", Font, Brushes.Black, Dial.Left + Side * 0.12F, Dial.Bottom - Side * 0.15F)
            g.DrawString(Scala.MaxValue.ToString(), Font, Brushes.Black, Dial.Right - Side * 0.3F, Dial.Bottom - Side * 0.15F)
            If Labels.Count > 0 Then g.DrawString(Labels(0).Text, Font, Brushes.Black, Centro.X - 12, Centro.Y + Side * 0.15F)
        End Sub
    End Class

    Public Class ArcScaleComponent
        Inherits Element
        Public ReadOnly Ranges As New ElementCollection(Of ArcScaleRange)(Me)
        Private _Value, _MaxValue As Single

        Public Property Value() As Single
            Get
                Return _Value
            End Get
            Set(ByVal value As Single)
                _Value = value
                Changed()
            End Set
        End Property

        Public Property MaxValue() As Single
            Get
                Return _MaxValue
            End Get
            Set(ByVal value As Single)
                _MaxValue = value
                Changed()
            End Set
        End Property
    End Class

    Public Class ArcScaleRange
        Inherits Element
        Private _StartValue, _EndValue As Single

        Public Property StartValue() As Single
            Get
                Return _StartValue
            End Get
            Set(ByVal value As Single)
                _StartValue = value
                Changed()
            End Set
        End Property

        Public Property EndValue() As Single
            Get
                Return _EndValue
            End Get
            Set(ByVal value As Single)
                _EndValue = value
                Changed()
            End Set
        End Property
    End Class

    ' Declared by the designer files; nothing in the program reaches them.
    Public Class ArcScaleBackgroundLayerComponent
    End Class

    Public Class ArcScaleNeedleComponent
    End Class

    Public Class ArcScaleSpindleCapComponent
    End Class

End Namespace

Namespace DevExpress.XtraCharts

    Public Class ChartControl
        Inherits Control
        Public ReadOnly Titles As New ElementCollection(Of Title)(Me)
        Public ReadOnly Series As New ElementCollection(Of Series)(Me)
        Private _DataSource As Object

        Public Sub New()
            DoubleBuffered = True
        End Sub

        Public Property DataSource() As Object
            Get
                Return _DataSource
            End Get
            Set(ByVal value As Object)
                _DataSource = value
                Invalidate()
            End Set
        End Property

        ' The title on top, then one bar per row of the DataSource table, scaled to the highest value.
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            If Titles.Count > 0 Then g.DrawString(Titles(0).Text, Font, Brushes.Black, 10, 5)
            ' Only a DataTable source is drawn, and only as bars of the first value member of the
            ' first series. The real ChartControl also binds other list sources and draws every
            ' series in the view type set on it.
            Dim Tabella As DataTable = TryCast(_DataSource, DataTable)
            If Tabella Is Nothing OrElse Series.Count = 0 OrElse Tabella.Rows.Count = 0 Then Exit Sub
            Dim Valori As New List(Of Double)
            For Each Riga As DataRow In Tabella.Rows
                Valori.Add(If(IsDBNull(Riga(Series(0).ValueDataMembers(0))), 0, CDbl(Riga(Series(0).ValueDataMembers(0)))))
            Next
            Dim Massimo As Double = Math.Max(1, Valori.Max())
            Dim Larghezza As Single = (Width - 20) / CSng(Valori.Count)
            Dim Altezza As Single = Height - 60
            For i As Integer = 0 To Valori.Count - 1
                Dim h As Single = CSng(Altezza * Valori(i) / Massimo)
                Dim x As Single = 10 + i * Larghezza
                g.FillRectangle(Brushes.SteelBlue, x + 2, 25 + Altezza - h, Larghezza - 4, h)
                g.DrawString(Valori(i).ToString(), Font, Brushes.Black, x + 2, 12 + Altezza - h)
                g.DrawString(Tabella.Rows(i)(Series(0).ArgumentDataMember).ToString(), Font, Brushes.Black, x + 2, 30 + Altezza)
            Next
        End Sub
    End Class

    Public Class Title
        Inherits Element
        Private _Text As String = ""

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
                Changed()
            End Set
        End Property
    End Class

    Public Class Series
        Inherits Element
        Public ArgumentDataMember As String
        Public ReadOnly ValueDataMembers As New List(Of String)
    End Class

End Namespace
