' Builds a statistics dashboard form that connects to SQL Server using a connection string passed
' as a command-line argument, then fills month gauges, labels and charts for the year picked in
' cmbAnno. Load opens the connections, fills the year and area combos, and hides every control
' except the menu. Changing the year calls one of the VisualizzaDati_ routines, chosen by
' TipoStatistica. Those routines share dbConnection, rewrite the work tables wTmp_Scamper and
' wTmp_AnalisiGMX, and then read them back. The helpers at the end turn dates and times into SQL
' literal text for the queries built by string concatenation.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form loads; any failure shows a message box and closes the form.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strCommandLine As String
        Dim myArgs() As String
        Dim anno As Short

        ' Element 0 is the program path, so the loop below starts at index 1.
        myArgs = System.Environment.GetCommandLineArgs()

        'acquisizione parametri iniziali

        Dim cmdDaName As SqlCommand
        Dim daName As SqlDataAdapter = New SqlDataAdapter()
        Dim i As Short

        cmdDaName = New SqlCommand

        Dim dsName As DataSet = New DataSet

        ' Each pass overwrites strCommandLine, so only the last argument is kept as the connection
        ' string.
        For i = 1 To UBound(myArgs)
            strCommandLine = myArgs(i)
        Next

        ' With no arguments the loop never runs and strCommandLine stays Nothing, which VB
        ' compares equal to "", so the form closes here.
        If strCommandLine = "" Then
            MsgBox("Impossibile avviare l'applicazione.", MsgBoxStyle.OkOnly, "TO.M.M.YS. Dashboard")
            Me.Close()
            Exit Sub
        End If

        Try
            ' All three connections use the same connection string and are opened before anything
            ' else reads data.
            dbConnection.ConnectionString = strCommandLine
            dbConnection.Open()

            dbConnection1.ConnectionString = strCommandLine
            dbConnection1.Open()
            dbConnection2.ConnectionString = strCommandLine
            dbConnection2.Open()


            ' The splash is shown for three seconds on the UI thread, so the form does not respond
            ' during that time.
            Splash.Show()
            Threading.Thread.Sleep(3000)
            Splash.Close()


            'inizio programma vero e proprio
            anno = Year(Now())
            ' Adds the current year and then the nine years before it, newest first.
            cmbAnno.Items.Clear()
            For i = 1 To 10
                cmbAnno.Items.Add(anno)
                anno = anno - 1
            Next
            ' After ten decrements anno is ten below the current year, so adding 10 selects the
            ' current year (e.g. start 2024, anno ends at 2014, text becomes 2024).
            cmbAnno.Text = anno + 10
            cmbAnno.Visible = False

            cmdDaName.Connection = dbConnection
            cmdDaName.CommandType = Data.CommandType.Text
            ' Reads the list of areas for CmbAree; the code is stored as the value and the
            ' description is shown.
            Dim SelectString As String = "SELECT Codice_Area, Descrizi  FROM Anagrafica_Aree "
            cmdDaName.CommandText = SelectString
            daName.SelectCommand = cmdDaName

            daName.Fill(dsName)
            cmdDaName.Dispose()
            daName.Dispose()

            ' Binding to the filled table means SelectedValue later returns a Codice_Area, which
            ' VisualizzaDati_Corsi uses as a query parameter.
            CmbAree.DataSource = dsName.Tables(0)
            CmbAree.DisplayMember = "Descrizi"
            CmbAree.ValueMember = "Codice_Area"

            ' Every control except the menu starts hidden, so the user picks a statistic from the
            ' menu first.
            For i = 0 To Me.Controls.Count - 1
                If Me.Controls(i).Name <> "MenuStrip1" Then Me.Controls(i).Visible = False
            Next
            Exit Sub

        Catch exSql As SqlException
            ' Connection failures get a generic message; other errors show their own text.
            MsgBox("Errore di connessione", MsgBoxStyle.OkOnly, "SQL Exception Error")
            dbConnection.Close()
            dbConnection1.Close()
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errore")
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Shows access counts per month for the selected year on twelve gauges with labels, then fills
    ''' the weekday bar chart through the work table wTmp_Scamper.
    ''' </summary>
    Private Sub VisualizzaDati_Accessi()
        'visualizzo dati accessi
        Dim EsponenteCifra As String
        Dim Esponente As Boolean
        Dim i As Long
        Dim Anno As Short
        Dim Mese As Short
        Dim NomeMese As String
        Dim UtiMese As Long

        Dim daViewMaxPresAzi As SqlDataAdapter = New SqlDataAdapter()

        Dim cmdDTV As SqlCommand = New SqlCommand
        Dim dsLog As DataSet = New DataSet


        Dim SelectString As String
        Dim dtRDem As SqlDataReader

        Cursor = Cursors.WaitCursor

        Anno = CInt(CmbAnno.Text)

        'inizio lettura dati
        LblTitolo.Visible = True
        LblTitolo.Text = "Numero accessi"


        cmdDTV.Connection = dbConnection
        cmdDTV.CommandType = Data.CommandType.Text


        ' Returns one row per month that has attendance records, holding the month number and its
        ' count; the year is inserted directly as a number.
        SelectString = "SELECT Datepart(Month,Data_Presenza),  Count(ID_Presenza)  FROM Presenze  WHERE (DatePart(Year, Data_Presenza) = " & Anno & ")  GROUP BY Datepart(Month,Data_Presenza) "
        cmdDTV.CommandText = SelectString
        daViewMaxPresAzi.SelectCommand = cmdDTV

        i = 0

        dtRDem = daViewMaxPresAzi.SelectCommand.ExecuteReader()

        ' First pass over the results only finds the largest monthly count, which sets the gauge
        ' scale.
        Do While dtRDem.Read
            UtiMese = dtRDem(1)
            If UtiMese > i Then
                i = UtiMese
            End If
        Loop

        dtRDem.Close()
        dtRDem = Nothing

        ' Rounds the maximum up to a gauge full-scale value: 73 becomes 100 with no multiplier,
        ' and 2,340 becomes 5000. From 10,000 to 49,999 the value is kept, and at 50,000 or more
        ' no case matches, so Esponente stays False.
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

        ' Large scales are shown divided by 100 with an "x100" tag: a 5000 maximum becomes 50. For
        ' 23,456, dividing gives 234.56, which is rounded to 235 when stored in the Long.
        If Esponente Then
            EsponenteCifra = "x100"
            i = i / 100
        Else
            EsponenteCifra = ""
        End If


        ' The gauges must be scaled before values are assigned, which is why the same query is
        ' read twice.
        InizializzaGauge_Accessi(EsponenteCifra, i)

        ' Second pass runs the same command again. Months with no rows are not touched by this
        ' loop.
        dtRDem = daViewMaxPresAzi.SelectCommand.ExecuteReader()
        Do While dtRDem.Read

            UtiMese = dtRDem(1)
            Mese = dtRDem(0)

            Select Case Mese
                Case 1
                    NomeMese = "Gennaio"
                    ' The label shows the unscaled count. The gauge value is divided by 100 when
                    ' the multiplier is on, so 1,234 becomes 12.34 and is rounded to 12 in the
                    ' Long.
                    lblGen.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge1.Scales(0).Value = UtiMese
                Case 2
                    NomeMese = "Febbraio"
                    lblFeb.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge2.Scales(0).Value = UtiMese
                Case 3
                    NomeMese = "Marzo"
                    lblMar.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge3.Scales(0).Value = Format(UtiMese, "##,##0")
                Case 4
                    NomeMese = "Aprile"
                    lblApr.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge4.Scales(0).Value = UtiMese
                Case 5
                    NomeMese = "Maggio"
                    lblMag.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge5.Scales(0).Value = UtiMese
                Case 6
                    NomeMese = "Giugno"
                    lblGiu.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge6.Scales(0).Value = UtiMese
                Case 7
                    NomeMese = "Luglio"
                    lblLug.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge7.Scales(0).Value = UtiMese
                Case 8
                    NomeMese = "Agosto"
                    lblAgo.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge8.Scales(0).Value = UtiMese
                Case 9
                    NomeMese = "Settembre"
                    lblSet.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge9.Scales(0).Value = UtiMese
                Case 10
                    NomeMese = "Ottobre"
                    lblOtt.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge10.Scales(0).Value = UtiMese
                Case 11
                    NomeMese = "Novembre"
                    lblNov.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge11.Scales(0).Value = UtiMese
                Case 12
                    NomeMese = "Dicembre"
                    lblDic.Text = NomeMese & ": " & Format(UtiMese, "##,##0")
                    If Esponente Then UtiMese = UtiMese / 100
                    Gauge12.Scales(0).Value = UtiMese
            End Select
        Loop

        dtRDem.Close()
        dtRDem = Nothing

        'carico tabella grafici a barre
        SelectString = "DELETE FROM wTmp_Scamper "
        ' Empties the work table before the weekday totals are inserted.
        cmdDTV.CommandText = SelectString
        cmdDTV.ExecuteNonQuery()

        ' Counts accesses for the year grouped by DATEPART weekday number.
        SelectString = "INSERT INTO wTmp_Scamper_SQL (WDay, Uti1) SELECT Datepart(WeekDay,Data_Presenza) AS GSett,  Count(ID_Presenza) AS Presenze  FROM Presenze  WHERE (DatePart(Year, Data_Presenza) = " & Anno & ")  GROUP BY Datepart(WeekDay,Data_Presenza)  ORDER BY Datepart(WeekDay,Data_Presenza) "
        cmdDTV.CommandText = SelectString
        cmdDTV.ExecuteNonQuery()

        ' Renumbers the weekday so the value 1 becomes 7 and every other value drops by one (2
        ' becomes 1), putting the DATEPART value 1 at the end of the week.
        SelectString = "UPDATE wTmp_Scamper  SET wTmp_Scamper.WDay=CASE WHEN WDay=1 THEN 7 ELSE WDay-1 END  FROM wTmp_Scamper"
        cmdDTV.CommandText = SelectString
        cmdDTV.ExecuteNonQuery()


        ' Joins the renumbered weekday to wCab_Settimana to get each day's name as the chart
        ' argument and the count as the chart value.
        SelectString = "SELECT wCab_Settimana.GiornoSet AS Argomento, Uti1 AS Valore  FROM wTmp_Scamper INNER JOIN wCab_Settimana ON wTmp_Scamper.WDay = wCab_Settimana.ID  ORDER BY WDay "
        cmdDTV.CommandText = SelectString
        daViewMaxPresAzi.SelectCommand = cmdDTV
        daViewMaxPresAzi.Fill(dsLog)
        cmdDTV.Dispose()
        daViewMaxPresAzi.Dispose()
        ChartControl2.DataSource = dsLog.Tables(0)


        Cursor = Cursors.Default

        ' Restores the normal cursor first, then runs the follow-up chart loading for accesses.
        Carica_Grafici_Accessi(1)


    End Sub

    ''' <summary>
    ''' Shows, for each month, the ratio of course attendance to scheduled course capacity in the
    ''' selected area. The work table wTmp_AnalisiGMX holds daily capacity rows (GX=1) and monthly
    ''' summary rows (GX=0).
    ''' </summary>
    Private Sub VisualizzaDati_Corsi()
        'visualizzo dati corsi
        Dim Anno As Short
        Dim AnnoCorrente As Short
        Dim Percentuale As Double
        Dim Mese As Short
        Dim MeseCorrente As Short
        Dim NomeMese As String
        Dim Massimo As Long
        Dim Utilizzo As Long

        Dim daViewMaxPresAzi As SqlDataAdapter = New SqlDataAdapter()

        Dim cmdDTV As SqlCommand = New SqlCommand

        Dim cArea As String
        Dim SelectString As String

        Dim dtRDem As SqlDataReader

        Dim DDal As Date
        Dim DAl As Date
        Dim AChe As Date

        Try
            Cursor = Cursors.WaitCursor

            'pulisco grafici e label
            InizializzaGauge_Corsi()


            ' One command object is reused for every statement below, so the @Codice_Area
            ' parameter added later goes with every later command text.
            cmdDTV.Connection = dbConnection
            cmdDTV.CommandType = Data.CommandType.Text

            Anno = CInt(CmbAnno.Text)

            'inizio lettura dati
            LblTitolo.Visible = True
            LblTitolo.Text = "Riempimento corsi"

            ' Throws if no area is selected; the Catch below reports that error.
            cArea = CmbAree.SelectedValue.ToString

            ' The dates are built by parsing text, and the loop covers every day from 1 January to
            ' 31 December inclusive.
            DDal = CDate(Anno & "-1-1")
            DAl = CDate(Anno & "-12-31")
            AChe = DDal

            'pulisco tabella corsi
            SelectString = "DELETE FROM wTmp_AnalisiGMX"
            ' Both work tables are emptied so rows from earlier runs do not add to the new sums.
            cmdDTV.CommandText = SelectString
            cmdDTV.ExecuteNonQuery()

            'pulisco tabella scamper
            SelectString = "DELETE FROM wTmp_Scamper"
            cmdDTV.CommandText = SelectString
            cmdDTV.ExecuteNonQuery()

            ' Added once, outside the loop, because the same parameter serves each daily insert
            ' and the later attendance insert.
            cmdDTV.Parameters.AddWithValue("@Codice_Area", cArea)

            'carico tabella wTmp_AnalisiGMX per numero clienti massimi in iscrizione
            Do While AChe <= DAl
                MeseCorrente = Month(AChe)
                AnnoCorrente = Year(AChe)

                Dim gSett As Short
                ' DayOfWeek gives Sunday as 0, so it is changed to 7, making Monday 1 through
                ' Sunday 7 for the GiornoSettimana comparison.
                gSett = AChe.DayOfWeek
                If gSett = 0 Then
                    gSett = 7
                End If
                ' For one day, inserts a GX=1 row with MaxClienti for each course slot in the area
                ' that runs on that weekday and whose date range includes the day. This runs once
                ' per day of the year.
                SelectString = "INSERT INTO wTmp_AnalisiGMX_SQL (GX, ID_Corso, Codice_Corso, DescrAttivita, DataRif, GiornoSettimana, DaOre, AOre, MaxClienti, Mese, Anno ) " & _
                        " SELECT 1, Orario_Istruttori_Corsi.ID, Orario_Istruttori_Corsi.Codice_Corso, Anagrafica_Corsi.Descrizione, " & _
                        Data_SqlQ(AChe) & ", Orario_Istruttori_Corsi.GiornoSettimana, Orario_Istruttori_Corsi.DaOre, Orario_Istruttori_Corsi.AOre, " & _
                        "Orario_Istruttori_Corsi.MaxClienti, " & Num_SqlQ(MeseCorrente) & ", " & Num_SqlQ(AnnoCorrente) & _
                        " FROM Orario_Istruttori_Corsi INNER JOIN Anagrafica_Corsi ON Orario_Istruttori_Corsi.Codice_Corso=Anagrafica_Corsi.Codice_Corso  " & _
                        " WHERE Orario_Istruttori_Corsi.MaxClienti>0 AND Orario_Istruttori_Corsi.GiornoSettimana=" & Num_SqlQ(gSett) & " AND Orario_Istruttori_Corsi.DaData<=" & Data_SqlQ(AChe) & " AND Orario_Istruttori_Corsi.AData>=" & Data_SqlQ(AChe) & _
                        " AND Anagrafica_Corsi.Codice_Area=@Codice_Area"

                cmdDTV.CommandText = SelectString
                cmdDTV.ExecuteNonQuery()
                ' Moves to the next day; the loop stops after 31 December.
                AChe = DateAdd("d", 1, AChe)
            Loop

            'aggiorno la tabella dei max clienti con raggruppamento per mese e tipo prodotto
            SelectString = "INSERT INTO wTmp_AnalisiGMX_SQL (GX, Codice_Corso, DescrAttivita, MaxClienti, Mese)  SELECT 0, Codice_Corso, DescrAttivita, Sum(MaxClienti), Mese  FROM wTmp_AnalisiGMX  GROUP BY Codice_Corso, DescrAttivita, Mese "
            ' Adds GX=0 rows holding the total capacity per course and month, summed from the
            ' daily rows.
            cmdDTV.CommandText = SelectString
            cmdDTV.ExecuteNonQuery()


            'carico tabella scamper con utilizzo per tipoprodotto
            SelectString = " INSERT INTO wTmp_Scamper_SQL (Codice_Consulente, Tipo, Uti1)" & _
                " SELECT Presenze_Strutture.Codice_Struttura, Datepart(Month,Data_Presenza), Count(Presenze_Strutture.ID_Presenza) AS Presenze FROM Presenze_Strutture" & _
                " INNER JOIN Presenze ON Presenze_Strutture.ID_Presenza=Presenze.ID_Presenza" & _
                " INNER JOIN Anagrafica_Corsi ON Presenze_Strutture.Codice_Struttura=Anagrafica_Corsi.Codice_Corso " & _
                " WHERE Anagrafica_Corsi.Codice_Area=@Codice_Area" & _
                " AND Datepart(Year,Data_Presenza)=" & Anno & _
                " GROUP BY Presenze_Strutture.Codice_Struttura, Datepart(Month,Data_Presenza) "

            ' Counts attendance per course and month for the area and year. The course code goes
            ' into Codice_Consulente and the month goes into Tipo.
            cmdDTV.CommandText = SelectString
            cmdDTV.ExecuteNonQuery()


            SelectString = "UPDATE wTmp_AnalisiGMX  SET Presenze_Clienti_Corsi=wTmp_Scamper.Uti1  FROM wTmp_AnalisiGMX INNER JOIN wTmp_Scamper ON wTmp_AnalisiGMX.Codice_Corso=wTmp_Scamper.Codice_Consulente AND wTmp_AnalisiGMX.Mese=wTmp_Scamper.Tipo  WHERE wTmp_AnalisiGMX.GX=0"
            ' Copies those counts onto the monthly GX=0 rows with the same course and month; rows
            ' with no attendance are left as they are.
            cmdDTV.CommandText = SelectString
            cmdDTV.ExecuteNonQuery()


            'carico i dati definitivi da grafici
            SelectString = "SELECT Mese, SUM(MaxClienti) AS MaxClienti, SUM(Presenze_Clienti_Corsi) AS Presenze FROM wTmp_AnalisiGMX  WHERE wTmp_AnalisiGMX.GX=0  GROUP BY Mese "
            ' Returns total capacity and total attendance per month from the GX=0 rows only, so
            ' the daily rows are not counted twice.
            cmdDTV.CommandText = SelectString
            daViewMaxPresAzi.SelectCommand = cmdDTV


            dtRDem = daViewMaxPresAzi.SelectCommand.ExecuteReader()
            Do While dtRDem.Read
                Mese = dtRDem(0)
                Massimo = dtRDem(1)
                Utilizzo = dtRDem(2)
                ' The division is skipped when capacity is 0 to avoid dividing by zero, and
                ' Percentuale keeps its current value. For example, 300 attendances against 400
                ' places gives 0.75.
                If Massimo > 0 Then
                    Percentuale = Utilizzo / Massimo
                End If

                Select Case Mese
                    Case 1
                        NomeMese = "Gennaio"
                        lblGen.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        ' The label formats the ratio as a percentage ("75.00%"), while the gauge
                        ' gets the same ratio times 100 (75).
                        Gauge1.Scales(0).Value = Percentuale * 100
                    Case 2
                        NomeMese = "Febbraio"
                        lblFeb.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge2.Scales(0).Value = Percentuale * 100
                    Case 3
                        NomeMese = "Marzo"
                        lblMar.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge3.Scales(0).Value = Percentuale * 100
                    Case 4
                        NomeMese = "Aprile"
                        lblApr.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge4.Scales(0).Value = Percentuale * 100
                    Case 5
                        NomeMese = "Maggio"
                        lblMag.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge5.Scales(0).Value = Percentuale * 100
                    Case 6
                        NomeMese = "Giugno"
                        lblGiu.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge6.Scales(0).Value = Percentuale * 100
                    Case 7
                        NomeMese = "Luglio"
                        lblLug.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge7.Scales(0).Value = Percentuale * 100
                    Case 8
                        NomeMese = "Agosto"
                        lblAgo.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge8.Scales(0).Value = Percentuale * 100
                    Case 9
                        NomeMese = "Settembre"
                        lblSet.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge9.Scales(0).Value = Percentuale * 100
                    Case 10
                        NomeMese = "Ottobre"
                        lblOtt.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge10.Scales(0).Value = Percentuale * 100
                    Case 11
                        NomeMese = "Novembre"
                        lblNov.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge11.Scales(0).Value = Percentuale * 100
                    Case 12
                        NomeMese = "Dicembre"
                        lblDic.Text = NomeMese & ": " & Format(Percentuale, "0.00%")
                        Gauge12.Scales(0).Value = Percentuale * 100
                End Select
            Loop

            dtRDem.Close()
            dtRDem = Nothing

            Cursor = Cursors.Default

            ' Called only after the reader is closed, so the connection is free for the course
            ' list.
            Call Carica_Lista_Corsi(1)

        Catch ex As Exception
            ' Closes the reader only if it was opened, and restores the cursor before reporting
            ' the error.
            If dtRDem IsNot Nothing Then dtRDem.Close()
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errore")
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the current statistic when the year changes. Any value of TipoStatistica other than
    ''' 1, 2 or 3 does nothing.
    ''' </summary>
    Private Sub cmbAnno_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAnno.SelectedValueChanged
        Select Case TipoStatistica
            Case 1
                Call VisualizzaDati_Accessi()
            Case 2
                Call VisualizzaDati_Incassato()
            Case 3
                Call VisualizzaDati_Corsi()
        End Select
    End Sub

    ''' <summary>
    ''' Returns a SQL time literal fixed on the date 1900-1-1, so 14:05:09 becomes '1900-1-1
    ''' 14:05:09'. Nothing gives the unquoted text Null, which becomes SQL NULL when concatenated.
    ''' </summary>
    Function Ora_SqlG(ByVal Orario)
        If IsNothing(Orario) Then
            Ora_SqlG = "Null"
            Exit Function
        End If

        Ora_SqlG = "'1900-1-1 " & Format(Orario, "HH") & ":" & Format(Orario, "mm") & ":" & Format(Orario, "ss") & "'"

        Exit Function
    End Function

    ''' <summary>
    ''' Returns an ODBC date escape literal, so 5 March gives {d 'yyyy-03-05'} with the four-digit
    ''' year. Nothing gives the unquoted text Null.
    ''' </summary>
    Function Data_SqlQ(ByVal Dat)
        If IsNothing(Dat) Then
            Data_SqlQ = "Null"
            Exit Function
        End If

        Data_SqlQ = "{d '" & Format(Dat, "yyyy") & "-" & Format(Dat, "MM") & "-" & Format(Dat, "dd") & "'}"

        Exit Function
    End Function

End Class
