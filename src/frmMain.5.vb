Imports DevExpress.XtraCharts
Imports System.Data.OleDb
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Resets the monthly view. Gauge N stands for month N, from Gauge1 for January to Gauge12 for
    ''' December. Each one is paired with the Italian month label set right after its block. Every
    ''' gauge gets the same caption and the same maximum, so all twelve dials read on one common
    ''' scale.
    ''' </summary>
    Private Sub InizializzaGauge_FI(ByVal LabelText As String, ByVal MaxPresenze As Long)
        ' Visibility is set explicitly for every control, so the view looks the same whatever
        ' state the form was in before this call.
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
        ' Only ChartControl2 is left visible alongside the gauges; ChartControl1 and the grid are
        ' hidden so they don't overlap this view.
        ChartControl1.Visible = False
        ChartControl2.Visible = True
        DataGridView1.Visible = False
        ' Each gauge must already have at least one scale and one label, since index 0 is read
        ' without a check. The value goes back to 0 so no figure from an earlier load stays on the
        ' dial.
        Gauge1.Scales(0).Value = 0
        Gauge1.Labels(0).Text = LabelText
        ' The block of value, caption and maximum repeats for every month; a change to one block
        ' should be made to all twelve so the dials stay comparable.
        Gauge1.Scales(0).MaxValue = MaxPresenze
        lblGen.Text = "Gennaio: "
        Gauge2.Scales(0).Value = 0
        Gauge2.Labels(0).Text = LabelText
        Gauge2.Scales(0).MaxValue = MaxPresenze
        lblFeb.Text = "Febbraio: "
        Gauge3.Scales(0).Value = 0
        Gauge3.Labels(0).Text = LabelText
        Gauge3.Scales(0).MaxValue = MaxPresenze
        lblMar.Text = "Marzo: "
        Gauge4.Scales(0).Value = 0
        Gauge4.Labels(0).Text = LabelText
        Gauge4.Scales(0).MaxValue = MaxPresenze
        lblApr.Text = "Aprile: "
        Gauge5.Scales(0).Value = 0
        Gauge5.Labels(0).Text = LabelText
        Gauge5.Scales(0).MaxValue = MaxPresenze
        lblMag.Text = "Maggio: "
        Gauge6.Scales(0).Value = 0
        Gauge6.Labels(0).Text = LabelText
        Gauge6.Scales(0).MaxValue = MaxPresenze
        lblGiu.Text = "Giugno: "
        Gauge7.Scales(0).Value = 0
        Gauge7.Labels(0).Text = LabelText
        Gauge7.Scales(0).MaxValue = MaxPresenze
        lblLug.Text = "Luglio: "
        Gauge8.Scales(0).Value = 0
        Gauge8.Labels(0).Text = LabelText
        Gauge8.Scales(0).MaxValue = MaxPresenze
        lblAgo.Text = "Agosto: "
        Gauge9.Scales(0).Value = 0
        Gauge9.Labels(0).Text = LabelText
        Gauge9.Scales(0).MaxValue = MaxPresenze
        lblSet.Text = "Settembre: "
        Gauge10.Scales(0).Value = 0
        Gauge10.Labels(0).Text = LabelText
        Gauge10.Scales(0).MaxValue = MaxPresenze
        lblOtt.Text = "Ottobre: "
        Gauge11.Scales(0).Value = 0
        Gauge11.Labels(0).Text = LabelText
        Gauge11.Scales(0).MaxValue = MaxPresenze
        lblNov.Text = "Novembre: "
        Gauge12.Scales(0).Value = 0
        Gauge12.Labels(0).Text = LabelText
        Gauge12.Scales(0).MaxValue = MaxPresenze
        lblDic.Text = "Dicembre: "

    End Sub
End Class
