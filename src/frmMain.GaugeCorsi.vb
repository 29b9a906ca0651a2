' Prepares the form's monthly statistics view by switching the display from charts to twelve
' gauges and resetting each gauge to an empty reading. A single private method does this. It takes
' no parameters and only sets properties, so calling it again restores the same zero state. Every
' month gets the same percentage scale and the same three bands, so the gauges start out identical
' apart from their month label.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Statistiche"
#Region "Corsi"
    ''' <summary>
    ''' Resets the twelve month gauges to zero and shows them in place of the charts. Each gauge
    ''' must already hold at least one scale with three ranges and at least one label, because every
    ''' access uses a fixed index and a missing entry raises an exception instead of being created.
    ''' </summary>
    Private Sub InizializzaGauge_Corsi()
        ' All twelve gauge controls are made visible before any gauge value is touched, so the
        ' whole set appears together and the charts are hidden just after.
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
        ' Both charts are hidden so that only the gauges occupy the statistics area.
        ChartControl1.Visible = False
        ChartControl2.Visible = False
        ' The reading starts at 0.0, the bottom of the 0 to 100 scale, so a freshly reset gauge
        ' points into the first band.
        Gauge1.Scales(0).Value = 0.0
        Gauge1.Labels(0).Text = "%"

        ' A maximum of 100 makes the scale a percentage, which matches the % label set just above.
        Gauge1.Scales(0).MaxValue = 100
        ' The scale is split into three bands of about a third each. The second and third bands
        ' start one unit after the previous band ends. Readings strictly between 33.3333321 and
        ' 34.3333321, such as 34.0, therefore lie in no band, and so do readings between 66.666664
        ' and 67.6666641.
        Gauge1.Scales(0).Ranges(0).StartValue = 0
        Gauge1.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge1.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge1.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge1.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge1.Scales(0).Ranges(2).EndValue = 100
        ' Gauge1 is paired with the January label, which holds only the month name followed by a
        ' colon and a space.
        lblGen.Text = "Gennaio: "


        ' Each month from here repeats the same settings on the next gauge. A change to the bands
        ' or the maximum must be made in all twelve blocks to keep the gauges consistent.
        Gauge2.Scales(0).Value = 0.0
        Gauge2.Labels(0).Text = "%"

        Gauge2.Scales(0).MaxValue = 100
        Gauge2.Scales(0).Ranges(0).StartValue = 0
        Gauge2.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge2.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge2.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge2.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge2.Scales(0).Ranges(2).EndValue = 100
        lblFeb.Text = "Febbraio: "

        Gauge3.Scales(0).Value = 0.0
        Gauge3.Labels(0).Text = "%"

        Gauge3.Scales(0).MaxValue = 100
        Gauge3.Scales(0).Ranges(0).StartValue = 0
        Gauge3.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge3.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge3.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge3.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge3.Scales(0).Ranges(2).EndValue = 100
        lblMar.Text = "Marzo: "

        Gauge4.Scales(0).Value = 0.0
        Gauge4.Labels(0).Text = "%"

        Gauge4.Scales(0).MaxValue = 100
        Gauge4.Scales(0).Ranges(0).StartValue = 0
        Gauge4.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge4.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge4.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge4.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge4.Scales(0).Ranges(2).EndValue = 100
        lblApr.Text = "Aprile: "

        Gauge5.Scales(0).Value = 0.0
        Gauge5.Labels(0).Text = "%"

        Gauge5.Scales(0).MaxValue = 100
        Gauge5.Scales(0).Ranges(0).StartValue = 0
        Gauge5.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge5.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge5.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge5.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge5.Scales(0).Ranges(2).EndValue = 100
        lblMag.Text = "Maggio: "

        Gauge6.Scales(0).Value = 0.0
        Gauge6.Labels(0).Text = "%"

        Gauge6.Scales(0).MaxValue = 100
        Gauge6.Scales(0).Ranges(0).StartValue = 0
        Gauge6.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge6.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge6.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge6.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge6.Scales(0).Ranges(2).EndValue = 100
        lblGiu.Text = "Giugno: "

        Gauge7.Scales(0).Value = 0.0
        Gauge7.Labels(0).Text = "%"

        Gauge7.Scales(0).MaxValue = 100
        Gauge7.Scales(0).Ranges(0).StartValue = 0
        Gauge7.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge7.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge7.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge7.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge7.Scales(0).Ranges(2).EndValue = 100
        lblLug.Text = "Luglio: "

        Gauge8.Scales(0).Value = 0.0
        Gauge8.Labels(0).Text = "%"

        Gauge8.Scales(0).MaxValue = 100
        Gauge8.Scales(0).Ranges(0).StartValue = 0
        Gauge8.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge8.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge8.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge8.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge8.Scales(0).Ranges(2).EndValue = 100
        lblAgo.Text = "Agosto: "

        Gauge9.Scales(0).Value = 0.0
        Gauge9.Labels(0).Text = "%"

        Gauge9.Scales(0).MaxValue = 100
        Gauge9.Scales(0).Ranges(0).StartValue = 0
        Gauge9.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge9.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge9.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge9.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge9.Scales(0).Ranges(2).EndValue = 100
        lblSet.Text = "Settembre: "

        Gauge10.Scales(0).Value = 0.0
        Gauge10.Labels(0).Text = "%"

        Gauge10.Scales(0).MaxValue = 100
        Gauge10.Scales(0).Ranges(0).StartValue = 0
        Gauge10.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge10.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge10.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge10.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge10.Scales(0).Ranges(2).EndValue = 100
        lblOtt.Text = "Ottobre: "

        Gauge11.Scales(0).Value = 0.0
        Gauge11.Labels(0).Text = "%"

        Gauge11.Scales(0).MaxValue = 100
        Gauge11.Scales(0).Ranges(0).StartValue = 0
        Gauge11.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge11.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge11.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge11.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge11.Scales(0).Ranges(2).EndValue = 100
        lblNov.Text = "Novembre: "

        ' Gauge12 is the last block and pairs with the December label, completing the fixed order
        ' of Gauge1 to Gauge12 for January to December.
        Gauge12.Scales(0).Value = 0.0
        Gauge12.Labels(0).Text = "%"

        Gauge12.Scales(0).MaxValue = 100
        Gauge12.Scales(0).Ranges(0).StartValue = 0
        Gauge12.Scales(0).Ranges(0).EndValue = 33.3333321
        Gauge12.Scales(0).Ranges(1).StartValue = 34.3333321
        Gauge12.Scales(0).Ranges(1).EndValue = 66.666664
        Gauge12.Scales(0).Ranges(2).StartValue = 67.6666641
        Gauge12.Scales(0).Ranges(2).EndValue = 100
        lblDic.Text = "Dicembre: "

    End Sub
#End Region
#End Region

End Class
