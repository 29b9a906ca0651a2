' Handlers for the statistics screen of frmMain, with two of its loaders. A Statistiche, Economico
' or Corsi menu click stores a view code in TipoStatistica (1 accessi, 2 incassato, 3
' riempimento), shows the year box and labels, then loads the year through
' cmbAnno_SelectedValueChanged. A click on one of the twelve month dials then loads that month's
' detail for the stored view. Carica_Grafici_Accessi counts Presenze rows into the scratch table
' wTmp_Scamper to feed two charts, and Carica_Lista_Corsi reads wTmp_AnalisiGMX into a grid.
Imports System.Data.SqlClient

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub GaugeControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GaugeControl1.Click
        ' TipoStatistica is set only by Statistica_Click, so before any menu choice, or for any
        ' other code, a dial click does nothing.
        Select Case TipoStatistica
            Case 1
                Carica_Grafici_Accessi(1)
            Case 2
                FatturatoIncassato(1)
            Case 3
                Carica_Lista_Corsi(1)
        End Select
    End Sub

    ''' <summary>
    ''' Dial N loads month N's detail of the current view, as GaugeControl1_Click does for January.
    ''' </summary>
    Private Sub GaugeControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GaugeControl2.Click, GaugeControl3.Click, GaugeControl4.Click, GaugeControl5.Click, GaugeControl6.Click, GaugeControl7.Click, GaugeControl8.Click, GaugeControl9.Click, GaugeControl10.Click, GaugeControl11.Click, GaugeControl12.Click
        ' The month comes from the control's name: "GaugeControl" is 12 characters, so Mid from 13
        ' turns "GaugeControl7" into 7 and "GaugeControl12" into 12.
        Dim Mese As Short = CShort(Mid(sender.Name, Len("GaugeControl") + 1))
        Select Case TipoStatistica
            Case 1
                Carica_Grafici_Accessi(Mese)
            Case 2
                FatturatoIncassato(Mese)
            Case 3
                Carica_Lista_Corsi(Mese)
        End Select
    End Sub

    ''' <summary>
    ''' Statistiche > Accessi, Economico > Incassato and Corsi > Riempimento pick the view that
    ''' cmbAnno_SelectedValueChanged runs, show the year box, the month labels and, for Riempimento,
    ''' the area box, then load the view for the year shown.
    ''' </summary>
    Private Sub Statistica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccessiToolStripMenuItem.Click, IncassatoToolStripMenuItem.Click, RiempimentoToolStripMenuItem.Click
        If sender Is AccessiToolStripMenuItem Then
            TipoStatistica = 1
        ElseIf sender Is IncassatoToolStripMenuItem Then
            TipoStatistica = 2
        Else
            TipoStatistica = 3
        End If
        cmbAnno.Visible = True
        ' Only the Riempimento view uses the area box, so it is hidden for the other two views.
        CmbAree.Visible = (TipoStatistica = 3)
        ' Only direct children of the form whose names start with "lbl" are shown; labels inside
        ' containers are not reached.
        For Each Controllo As Control In Me.Controls
            If Controllo.Name.StartsWith("lbl") Then Controllo.Visible = True
        Next
        cmbAnno_SelectedValueChanged(sender, e)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub Carica_Grafici_Accessi(ByVal Mese As Short)
        Dim Descrizione As String
        Dim i_Anno As Short
        Dim i_Sql, Descrizione_Fascia As String
        Dim SqlListino As SqlDataAdapter = New SqlDataAdapter
        Dim SqlQuery As SqlCommand = New SqlCommand
        Dim cProg_ As Int64
        Dim SqlQrst_ As SqlDataReader
        Dim Ds As DataSet = New DataSet
        Dim Ds1 As DataSet = New DataSet
        Dim Dt_Inizio, Dt_Fine As Date
        Me.Cursor = Cursors.WaitCursor

        ' CInt throws if the year box holds no number, and the value must fit a Short.
        i_Anno = CInt(Me.cmbAnno.Text)

        ' A month outside 1–12 leaves Descrizione unset, so the chart titles end after the colon.
        Select Case Mese
            Case 1
                Descrizione = "Gennaio"
            Case 2
                Descrizione = "Febbraio"
            Case 3
                Descrizione = "Marzo"
            Case 4
                Descrizione = "Aprile"
            Case 5
                Descrizione = "Maggio"
            Case 6
                Descrizione = "Giugno"
            Case 7
                Descrizione = "Luglio"
            Case 8
                Descrizione = "Agosto"
            Case 9
                Descrizione = "Settembre"
            Case 10
                Descrizione = "Ottobre"
            Case 11
                Descrizione = "Novembre"
            Case 12
                Descrizione = "Dicembre"
        End Select

        SqlQuery.Connection = dbConnection
        SqlQuery.CommandType = CommandType.Text

        ' The scratch table is emptied first so that only this month's rows reach the charts.
        i_Sql = "DELETE FROM wTmp_Scamper "
        SqlQuery.CommandText = i_Sql
        SqlQuery.ExecuteNonQuery()

        ' DATEPART(WeekDay) numbers days 1–7, and with SQL Server's default DATEFIRST of 7, Sunday
        ' is 1; one count of presences is made per weekday that has any.
        i_Sql = "INSERT INTO wTmp_Scamper_SQL (WDay, Uti1) " & _
                "SELECT Datepart(WeekDay,Data_Presenza) AS GSett, " & _
                " Count(ID_Presenza) AS Presenze " & _
                " FROM Presenze " & _
                " WHERE (DatePart(Year, Data_Presenza) = " & i_Anno & ") AND (DatePart(Month, Data_Presenza) = " & Mese & ") " & _
                " GROUP BY Datepart(WeekDay,Data_Presenza) " & _
                " ORDER BY Datepart(WeekDay,Data_Presenza) "
        SqlQuery.CommandText = i_Sql
        SqlQuery.ExecuteNonQuery()

        ' Shifts the numbering so Monday comes first: 1 becomes 7, 2 becomes 1, 3 becomes 2, and
        ' so on.
        i_Sql = "UPDATE wTmp_Scamper " & _
                " SET wTmp_Scamper.WDay=CASE WHEN WDay=1 THEN 7 ELSE WDay-1 END " & _
                " FROM wTmp_Scamper"
        SqlQuery.CommandText = i_Sql
        SqlQuery.ExecuteNonQuery()

        ' The join to wCab_Settimana on ID supplies the day name used as the chart argument;
        ' weekdays with no presences have no row and so no bar.
        i_Sql = "SELECT wCab_Settimana.GiornoSet AS Argomento, Uti1 AS Valore " & _
                " FROM wTmp_Scamper INNER JOIN wCab_Settimana ON wTmp_Scamper.WDay = wCab_Settimana.ID " & _
                " ORDER BY WDay "
        SqlQuery.CommandText = i_Sql

        SqlListino.SelectCommand = SqlQuery
        SqlListino.Fill(Ds)

        SqlQuery.Dispose()
        SqlListino.Dispose()

        ' The charts bind to the Argomento and Valore columns named in the SELECT.
        Me.ChartControl2.DataSource = Ds.Tables(0)
        ChartControl2.Titles(0).Text = "Settimana: " & Descrizione

        'PROSSIMO GRAFICO

        i_Sql = "DELETE FROM wTmp_Scamper "
        SqlQuery.CommandText = i_Sql
        SqlQuery.ExecuteNonQuery()

        i_Sql = "SELECT Cd_Fascia, Descrizione, Da_Ore, A_Ore " & _
                " FROM Anagrafica_Fasce_Orarie"
        SqlQuery.CommandText = i_Sql

        SqlListino.SelectCommand = SqlQuery
        ' The reader holds dbConnection open, so inside the loop the command is moved to
        ' dbConnection1 for the inserts; it stays on dbConnection1 for the statements after the
        ' loop.
        SqlQrst_ = SqlListino.SelectCommand.ExecuteReader
        While SqlQrst_.Read
            cProg_ = CLng(SqlQrst_.Item(0))
            Descrizione_Fascia = CStr(SqlQrst_.Item(1))
            Dt_Inizio = CDate(SqlQrst_.Item(2))
            Dt_Fine = CDate(SqlQrst_.Item(3))
            SqlQuery.Connection = dbConnection1
            ' Count returns 0 when nothing matches, so every time band gets a row. Both bounds are
            ' inclusive, so a presence exactly on a time shared by two bands is counted in both.
            i_Sql = "INSERT INTO wTmp_Scamper (Cd_FasciaO, Uti1) " & _
                    " SELECT " & cProg_ & " AS Fascia, " & _
                    "Count(ID_Presenza) " & _
                    " FROM Presenze " & _
                    " WHERE DatePart(Year, Data_Presenza) = " & i_Anno & _
                    " AND DatePart(Month, Data_Presenza) = " & Mese & _
                    " AND Ora_Presenza>=" & Ora_SqlG(Dt_Inizio) & " AND Ora_Presenza<=" & Ora_SqlG(Dt_Fine)
            SqlQuery.CommandText = i_Sql
            SqlQuery.ExecuteNonQuery()
        End While
        SqlQrst_.Close()

        ' Copies each band's description into Uti3 to serve as the chart label.
        i_Sql = "UPDATE wTmp_Scamper " & _
                " SET wTmp_Scamper.Uti3=Anagrafica_Fasce_Orarie.Descrizione " & _
                " FROM wTmp_Scamper INNER JOIN Anagrafica_Fasce_Orarie ON wTmp_Scamper.Cd_FasciaO=Anagrafica_Fasce_Orarie.Cd_Fascia "
        SqlQuery.CommandText = i_Sql
        SqlQuery.ExecuteNonQuery()

        ' Bars follow band code order, not count order.
        i_Sql = "SELECT Uti3 AS Argomento, Uti1 AS Valore " & _
            " FROM wTmp_Scamper " & _
            " ORDER BY Cd_FasciaO "
        SqlQuery.CommandText = i_Sql

        SqlListino.SelectCommand = SqlQuery
        SqlListino.Fill(Ds1)

        SqlQuery.Dispose()
        SqlListino.Dispose()

        Me.ChartControl1.DataSource = Ds1.Tables(0)
        ChartControl1.Titles(0).Text = "Fasce orarie: " & Descrizione

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Carica_Lista_Corsi(ByVal Mese As Short)
        Dim i_Sql As String
        Dim SqlListino As SqlDataAdapter = New SqlDataAdapter
        Dim SqlQuery As SqlCommand = New SqlCommand
        Dim Ds As DataSet = New DataSet

        Me.Cursor = Cursors.WaitCursor

        SqlQuery.Connection = dbConnection
        SqlQuery.CommandType = CommandType.Text

        ' Fill percentage is presences times 100 over capacity, kept to two decimals; for example,
        ' 45 presences with MaxClienti 60 gives 75.00. MaxClienti>0 keeps courses with no capacity
        ' out and avoids a division by zero.
        i_Sql = "SELECT DescrAttivita AS Corso, CONVERT(decimal(28,2),(Presenze_Clienti_Corsi*100.00)/MaxClienti) AS [% Riempimento] " & _
                " FROM wTmp_AnalisiGMX " & _
                " WHERE MaxClienti>0 AND GX=0 AND Mese=" & Mese & _
                " ORDER BY CONVERT(decimal(28,2),(Presenze_Clienti_Corsi*100.00)/MaxClienti) DESC"

        SqlQuery.CommandText = i_Sql

        SqlListino.SelectCommand = SqlQuery
        SqlListino.Fill(Ds)

        SqlQuery.Dispose()
        SqlListino.Dispose()

        ' The grid is shown with columns Corso and % Riempimento, fullest course first.
        DataGridView1.DataSource = Ds.Tables(0)
        DataGridView1.Visible = True
        Me.Cursor = Cursors.Default
    End Sub

End Class
