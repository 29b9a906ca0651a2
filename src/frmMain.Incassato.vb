' Builds a yearly dashboard of takings on frmMain from the Incassi table in the database behind
' dbConnection, for the year typed in cmbAnno. VisualizzaDati_Incassato sums the takings per month
' and picks one scale for all twelve dials. It then calls InizializzaGauge_FI to reset the dials
' and month labels, and writes each month's total onto them. It finishes by calling
' FatturatoIncassato, which fills ChartControl2 with one month's takings split by weekday.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the twelve gauge controls and ChartControl2 and hides ChartControl1 and the grid. Each
    ''' dial gets value 0, LabelText as its caption and MaxPresenze as its maximum. Each month label
    ''' is reset to its bare "&lt;Mese&gt;: " prefix, so a caller can append an amount to it
    ''' afterwards.
    ''' </summary>
    Private Sub InizializzaGauge_FI(ByVal LabelText As String, ByVal MaxPresenze As Long)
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
        ChartControl1.Visible = False
        ChartControl2.Visible = True
        DataGridView1.Visible = False
        Gauge1.Scales(0).Value = 0
        Gauge1.Labels(0).Text = LabelText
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

    ''' <summary>
    ''' Shows each month's takings from Incassi for the year in cmbAnno on its dial and label, on a
    ''' common scale picked from the peak month as VisualizzaDati_Accessi picks it, then January's
    ''' takings by weekday.
    ''' </summary>
    Private Sub VisualizzaDati_Incassato()
        Dim EsponenteCifra As String
        Dim Esponente As Boolean
        Dim i As Long
        Dim Importo As Double
        Dim cmdDTV As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim daIncassi As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(cmdDTV)
        Dim dtIncassi As DataTable = New DataTable
        ' Both arrays are in calendar order, so month number minus one indexes the matching dial
        ' and label.
        Dim Gauges() As DevExpress.XtraGauges.Win.Gauges.Circular.CircularGauge = {Gauge1, Gauge2, Gauge3, Gauge4, Gauge5, Gauge6, Gauge7, Gauge8, Gauge9, Gauge10, Gauge11, Gauge12}
        Dim Etichette() As Label = {lblGen, lblFeb, lblMar, lblApr, lblMag, lblGiu, lblLug, lblAgo, lblSet, lblOtt, lblNov, lblDic}

        Cursor = Cursors.WaitCursor

        LblTitolo.Visible = True
        LblTitolo.Text = "Incassato"

        cmdDTV.Connection = dbConnection
        cmdDTV.CommandText = "SELECT Datepart(Month,Data_Incasso) AS Mese, Sum(Importo) AS Importo  FROM Incassi  WHERE DatePart(Year, Data_Incasso) = @Anno  GROUP BY Datepart(Month,Data_Incasso) "
        ' CInt raises an exception if cmbAnno holds text that is not a whole number, before any
        ' query runs.
        cmdDTV.Parameters.AddWithValue("@Anno", CInt(cmbAnno.Text))
        ' Only months with at least one row in Incassi come back, so months without takings keep
        ' their zeroed dial and bare label.
        daIncassi.Fill(dtIncassi)

        ' Finds the peak monthly total, starting from 0. Because i is a Long, the peak is rounded
        ' to a whole number when stored. With no rows, i stays 0 and later becomes 100.
        For Each Riga As DataRow In dtIncassi.Rows
            If Riga(1) > i Then i = Riga(1)
        Next

        ' Rounds the peak up to a fixed maximum. For example, 80 becomes 100 with no exponent, and
        ' 750 becomes 1000 with the "x100" tag. Peaks from 10000 to 49999 keep their own value as
        ' the maximum. From 50000 upward no case matches, so Esponente stays False and the dial
        ' runs up to the raw peak.
        Select Case i
            Case Is < 100
                i = 100
                Esponente = False
            Case Is < 1000
                i = 1000
                Esponente = True
            Case Is < 5000
                i = 5000
                Esponente = True
            Case Is < 10000
                i = 10000
                Esponente = True
            Case Is < 50000
                Esponente = True
        End Select

        If Esponente Then
            EsponenteCifra = "x100"
            i = i / 100
        Else
            EsponenteCifra = ""
        End If

        ' This call must come before the loop below, because the loop appends to the labels and
        ' the reset clears any earlier amounts.
        InizializzaGauge_FI(EsponenteCifra, i)

        ' The label, reset to "<Mese>: ", gets the amount; the dial gets it divided by 100 on an
        ' "x100" scale.
        For Each Riga As DataRow In dtIncassi.Rows
            Importo = Riga(1)
            ' Format uses the current culture's thousands and decimal separators and always shows
            ' two decimals.
            Etichette(Riga(0) - 1).Text &= Format(Importo, "##,##0.00")
            Gauges(Riga(0) - 1).Scales(0).Value = If(Esponente, Importo / 100, Importo)
        Next

        Cursor = Cursors.Default

        ' Opens the weekday chart on January. ChartControl2 has just been made visible by
        ' InizializzaGauge_FI.
        FatturatoIncassato(1)
    End Sub

    ''' <summary>
    ''' Fills ChartControl2 with the takings of the given month of the year in cmbAnno, by weekday
    ''' from Monday to Sunday.
    ''' </summary>
    Private Sub FatturatoIncassato(ByVal Mese As Short)
        Dim Mesi() As String = {"Gennaio", "Febbraio", "Marzo", "Aprile", "Maggio", "Giugno", "Luglio", "Agosto", "Settembre", "Ottobre", "Novembre", "Dicembre"}
        Dim SqlQuery As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
        Dim SqlListino As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(SqlQuery)
        Dim Ds As DataSet = New DataSet

        Me.Cursor = Cursors.WaitCursor

        ' Datepart(WeekDay) gives Sunday 1, so it is shifted to wCab_Settimana's Monday 1 ... Sunday 7.
        SqlQuery.Connection = dbConnection
        ' Weekdays with no takings that month produce no row and do not appear in the chart.
        SqlQuery.CommandText = "SELECT wCab_Settimana.GiornoSet AS Argomento, Sum(Importo) AS Valore " & _
                " FROM Incassi INNER JOIN wCab_Settimana ON wCab_Settimana.ID = CASE WHEN Datepart(WeekDay,Data_Incasso)=1 THEN 7 ELSE Datepart(WeekDay,Data_Incasso)-1 END " & _
                " WHERE DatePart(Year, Data_Incasso) = @Anno AND DatePart(Month, Data_Incasso) = @Mese " & _
                " GROUP BY wCab_Settimana.ID, wCab_Settimana.GiornoSet " & _
                " ORDER BY wCab_Settimana.ID "
        SqlQuery.Parameters.AddWithValue("@Anno", CInt(cmbAnno.Text))
        SqlQuery.Parameters.AddWithValue("@Mese", CInt(Mese))
        SqlListino.Fill(Ds)

        ' Binds the first result table to the chart, replacing the previous month's data.
        Me.ChartControl2.DataSource = Ds.Tables(0)
        ChartControl2.Titles(0).Text = "Settimana: " & Mesi(Mese - 1)

        Me.Cursor = Cursors.Default
    End Sub
End Class
