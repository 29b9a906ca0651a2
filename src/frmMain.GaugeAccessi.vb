' Prepares the monthly access dashboard on the main form by switching the display from the data
' grid to twelve gauge controls and two charts, then resetting twelve gauges, one per calendar
' month, to the same empty state. Every gauge gets a zero reading, the caller's caption, a maximum
' equal to the caller's limit, and three bands that split that maximum into thirds. Each gauge has
' a month label, and each label is reset to its Italian month name. No data is read here; only
' layout and scale are set.
Partial Public Class frmMain
    Inherits Form

#Region "Metodi privati"

#Region "Gauges"

    ''' <summary>
    ''' LabelText becomes the caption of all twelve gauges and MaxPresenze the top of all twelve
    ''' scales, so every month is drawn against one shared scale and months can be compared by
    ''' needle position alone.
    ''' </summary>
    Private Sub InizializzaGauge_Accessi(ByVal LabelText As String, ByVal MaxPresenze As Long)
        ' The gauge view and DataGridView1 act as alternatives: all twelve gauge controls and both
        ' charts are shown, and the grid is hidden.
        GaugeControl1.Visible = True
        GaugeControl2.Visible = True
        GaugeControl3.Visible = True
        GaugeControl4.Visible = True
        GaugeControl5.Visible = True
        GaugeControl6.Visible = True
        GaugeControl7.Visible = True
        GaugeControl8.Visible = True
        GaugeControl9.Visible = True
        GaugeControl10.Visible = True
        GaugeControl11.Visible = True
        GaugeControl12.Visible = True
        Me.ChartControl1.Visible = True
        Me.ChartControl2.Visible = True
        DataGridView1.Visible = False

        ' Resetting the reading to zero keeps the needle from showing a value left over from an
        ' earlier call.
        Gauge1.Scales(0).Value = 0
        Gauge1.Labels(0).Text = LabelText
        ' The maximum is the caller's limit as given, with no check, so the scale always matches
        ' whatever MaxPresenze the caller passes.
        Gauge1.Scales(0).MaxValue = MaxPresenze
        Gauge1.Scales(0).Ranges(0).StartValue = 0
        ' MaxPresenze is a Long, but / is floating-point division in Visual Basic, so the thirds
        ' are not truncated. With MaxPresenze = 300 the bands are 0–100, 101–200 and 201–300. With
        ' MaxPresenze = 10 they are 0–3.33, 4.33–6.67 and 7.67–10.
        Gauge1.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        ' The + 1 starts each band one unit above the end of the band before it, which fits
        ' whole-number counts such as 100 then 101.
        Gauge1.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge1.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge1.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge1.Scales(0).Ranges(2).EndValue = MaxPresenze
        ' Each label pairs with a gauge by position, from lblGen with Gauge1 to lblDic with
        ' Gauge12. The text is reset to the month name and a colon, with nothing after it.
        lblGen.Text = "Gennaio: "

        ' Gauge2 through Gauge12 repeat Gauge1's nine steps exactly and differ only in their month
        ' label, so a change to the banding must be made in all twelve blocks.
        Gauge2.Scales(0).Value = 0
        Gauge2.Labels(0).Text = LabelText
        Gauge2.Scales(0).MaxValue = MaxPresenze
        Gauge2.Scales(0).Ranges(0).StartValue = 0
        Gauge2.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge2.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge2.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge2.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge2.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblFeb.Text = "Febbraio: "

        Gauge3.Scales(0).Value = 0
        Gauge3.Labels(0).Text = LabelText
        Gauge3.Scales(0).MaxValue = MaxPresenze
        Gauge3.Scales(0).Ranges(0).StartValue = 0
        Gauge3.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge3.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge3.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge3.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge3.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblMar.Text = "Marzo: "

        Gauge4.Scales(0).Value = 0
        Gauge4.Labels(0).Text = LabelText
        Gauge4.Scales(0).MaxValue = MaxPresenze
        Gauge4.Scales(0).Ranges(0).StartValue = 0
        Gauge4.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge4.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge4.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge4.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge4.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblApr.Text = "Aprile: "

        Gauge5.Scales(0).Value = 0
        Gauge5.Labels(0).Text = LabelText
        Gauge5.Scales(0).MaxValue = MaxPresenze
        Gauge5.Scales(0).Ranges(0).StartValue = 0
        Gauge5.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge5.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge5.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge5.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge5.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblMag.Text = "Maggio: "

        Gauge6.Scales(0).Value = 0
        Gauge6.Labels(0).Text = LabelText
        Gauge6.Scales(0).MaxValue = MaxPresenze
        Gauge6.Scales(0).Ranges(0).StartValue = 0
        Gauge6.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge6.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge6.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge6.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge6.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblGiu.Text = "Giugno: "

        ' The second half of the year follows the same pattern; each block touches only its own
        ' gauge and label, so the order of the blocks does not matter.
        Gauge7.Scales(0).Value = 0
        Gauge7.Labels(0).Text = LabelText
        Gauge7.Scales(0).MaxValue = MaxPresenze
        Gauge7.Scales(0).Ranges(0).StartValue = 0
        Gauge7.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge7.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge7.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge7.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge7.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblLug.Text = "Luglio: "

        Gauge8.Scales(0).Value = 0
        Gauge8.Labels(0).Text = LabelText
        Gauge8.Scales(0).MaxValue = MaxPresenze
        Gauge8.Scales(0).Ranges(0).StartValue = 0
        Gauge8.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge8.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge8.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge8.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge8.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblAgo.Text = "Agosto: "

        Gauge9.Scales(0).Value = 0
        Gauge9.Labels(0).Text = LabelText
        Gauge9.Scales(0).MaxValue = MaxPresenze
        Gauge9.Scales(0).Ranges(0).StartValue = 0
        Gauge9.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge9.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge9.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge9.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge9.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblSet.Text = "Settembre: "

        Gauge10.Scales(0).Value = 0
        Gauge10.Labels(0).Text = LabelText
        Gauge10.Scales(0).MaxValue = MaxPresenze
        Gauge10.Scales(0).Ranges(0).StartValue = 0
        Gauge10.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge10.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge10.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge10.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge10.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblOtt.Text = "Ottobre: "

        Gauge11.Scales(0).Value = 0
        Gauge11.Labels(0).Text = LabelText
        Gauge11.Scales(0).MaxValue = MaxPresenze
        Gauge11.Scales(0).Ranges(0).StartValue = 0
        Gauge11.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge11.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge11.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge11.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge11.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblNov.Text = "Novembre: "

        ' Gauge12 and lblDic close the year. Adding or removing a month needs a matching
        ' GaugeControl, Gauge and label, and a matching block here.
        Gauge12.Scales(0).Value = 0
        Gauge12.Labels(0).Text = LabelText
        Gauge12.Scales(0).MaxValue = MaxPresenze
        Gauge12.Scales(0).Ranges(0).StartValue = 0
        Gauge12.Scales(0).Ranges(0).EndValue = MaxPresenze / 3
        Gauge12.Scales(0).Ranges(1).StartValue = MaxPresenze / 3 + 1
        Gauge12.Scales(0).Ranges(1).EndValue = MaxPresenze / 3 * 2
        Gauge12.Scales(0).Ranges(2).StartValue = MaxPresenze / 3 * 2 + 1
        Gauge12.Scales(0).Ranges(2).EndValue = MaxPresenze
        lblDic.Text = "Dicembre: "
    End Sub
#End Region

#End Region
End Class
