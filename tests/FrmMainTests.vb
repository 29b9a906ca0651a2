Imports System.Text.RegularExpressions
Imports DevExpress.XtraCharts

' Drives frmMain as a user does, on rows each test inserts into the database of the connection
' string that the process gets as its last argument.
Public Class FrmMainTests
    ''' <summary>
    ''' Esegui opens a new SqlConnection on this string for each statement, so each helper call runs
    ''' on its own connection.
    ''' </summary>
    Private Shared ReadOnly Connessione As String = Environment.GetCommandLineArgs().Last()
    ''' <summary>
    ''' Indexed with a DayOfWeek value at 867 and 873, so the order must follow DayOfWeek, which
    ''' starts at Sunday = 0.
    ''' </summary>
    Private Shared ReadOnly Giorni() As String = {"Domenica", "Lunedi", "Martedi", "Mercoledi", "Giovedi", "Venerdi", "Sabato"}
    ''' <summary>
    ''' Every date the helpers insert, and the ten-year list expected at 758, is built from this
    ''' year.
    ''' </summary>
    Private ReadOnly Anno As Integer = Today.Year
    Private Form As BWDashboard.frmMain

    ''' <summary>
    ''' Runs before each test. It empties each table the tests write to, then leaves exactly two
    ''' areas, A1 and A2, which the area list and the fill view rely on.
    ''' </summary>
    <SetUp> Public Sub Svuota()
        For Each Tabella In {"Anagrafica_Aree", "Anagrafica_Corsi", "Orario_Istruttori_Corsi", "Presenze", "Presenze_Strutture", "Anagrafica_Fasce_Orarie", "Incassi", "wTmp_Scamper", "wTmp_AnalisiGMX"}
            Esegui("DELETE FROM " & Tabella)
        Next
        ' The names @p0 to @p3 match the order of the values, as Esegui names parameters by
        ' position.
        Esegui("INSERT INTO Anagrafica_Aree (Codice_Area, Descrizi) VALUES (@p0, @p1), (@p2, @p3)", "A1", "Nuoto", "A2", "Palestra")
    End Sub

    <TearDown> Public Sub Chiudi()
        ' Riempimento disposes and reopens Form, so only the last form it opened is disposed here.
        If Form IsNot Nothing Then Form.Dispose()
    End Sub

    Private Sub Apri()
        Form = New BWDashboard.frmMain
        Form.Show()
    End Sub

    Private Function Esegui(ByVal Sql As String, ByVal ParamArray Valori() As Object) As Object
        Using Conn As New SqlConnection(Connessione), Cmd As New SqlCommand(Sql, Conn)
            For i As Integer = 0 To Valori.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Valori(i))
            Next
            Conn.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    Private Sub Presenza(ByVal Id As Integer, ByVal Quando As Date, Optional ByVal Corso As String = Nothing)
        ' The date and the time go into separate columns: the day at midnight, and the time of day
        ' on 1 January 1900. For example, Monday at 9:00 gives that Monday plus 1900-01-01 09:00.
        Esegui("INSERT INTO Presenze (ID_Presenza, Data_Presenza, Ora_Presenza) VALUES (@p0, @p1, @p2)", Id, Quando.Date, New Date(1900, 1, 1).Add(Quando.TimeOfDay))
        ' Only attendances given a course also get a row tying the id to that course code.
        If Corso IsNot Nothing Then Esegui("INSERT INTO Presenze_Strutture (ID_Presenza, Codice_Struttura) VALUES (@p0, @p1)", Id, Corso)
    End Sub

    Private Sub Fasce()
        ' Two bands stored on 1 January 1900 like the attendance times: 8:00–12:59:59 and
        ' 13:00–22:00. Attendances at 9:00 and 10:00 fall in the first, one at 18:00 in the
        ' second, giving the "Mattina=3;Sera=1" expected at 799.
        Esegui("INSERT INTO Anagrafica_Fasce_Orarie (Cd_Fascia, Descrizione, Da_Ore, A_Ore) VALUES (@p0, @p1, @p2, @p3), (@p4, @p5, @p6, @p7)",
               1, "Mattina", #1/1/1900 8:00:00 AM#, #1/1/1900 12:59:59 PM#, 2, "Sera", #1/1/1900 1:00:00 PM#, #1/1/1900 10:00:00 PM#)
    End Sub

    ' Courses C1 and C3 of area A1 and C2 of A2, each for 5 clients on Mondays all year.
    Private Sub Corsi()
        For Each Corso In {({"C1", "Acquagym", "A1"}), ({"C3", "Nuoto libero", "A1"}), ({"C2", "Pilates", "A2"})}
            Esegui("INSERT INTO Anagrafica_Corsi (Codice_Corso, Descrizione, Codice_Area) VALUES (@p0, @p1, @p2)", Corso(0), Corso(1), Corso(2))
            ' The ID is the character code of the code's second character ('1' gives 49), so the
            ' three rows get distinct IDs. Each schedule runs 9:00–10:00 with 5 places, valid from
            ' 1 January to 31 December.
            Esegui("INSERT INTO Orario_Istruttori_Corsi (ID, Codice_Corso, GiornoSettimana, DaOre, AOre, MaxClienti, DaData, AData) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                   Asc(Corso(0)(1)), Corso(0), 1, #1/1/1900 9:00:00 AM#, #1/1/1900 10:00:00 AM#, 5, New Date(Anno, 1, 1), New Date(Anno, 12, 31))
        Next
    End Sub

    Private Function Lunedi(ByVal Mese As Integer) As Date
        ' The function name is the result variable. Stepping a day at a time from the 1st gives
        ' the first Monday of Mese in Anno.
        Lunedi = New Date(Anno, Mese, 1)
        Do While Lunedi.DayOfWeek <> DayOfWeek.Monday
            Lunedi = Lunedi.AddDays(1)
        Loop
    End Function

    Private Function Lunedi_Del_Mese(ByVal Mese As Integer) As Integer
        ' The first Monday, plus one more for each whole week left. For example, a 31-day month
        ' whose first Monday is the 3rd gives (31-3)\7+1 = 5.
        Return (Date.DaysInMonth(Anno, Mese) - Lunedi(Mese).Day) \ 7 + 1
    End Function

    Private Function Righe(ByVal Tabella As DataTable) As String
        ' Joins each row's first two columns as "a=b", with ";" between rows in row order, so the
        ' expected strings also check the order of the rows.
        Return String.Join(";", Tabella.Rows.Cast(Of DataRow).Select(Function(Riga) Riga(0) & "=" & Riga(1)))
    End Function

    ' Runs Azione, closes the message box it shows and returns the box's title.
    Private Function Messaggio(ByVal Azione As Action) As String
        Dim Titolo As String = Nothing
        ' A Windows Forms timer ticks through the message loop, so it still fires while a modal
        ' window opened by Azione pumps messages. Each tick takes the first open form that is not
        ' Form, keeps its title and closes it, letting Azione return. Titolo stays Nothing if no
        ' tick found one.
        Using Orologio As New Timer With {.Interval = 100}
            AddHandler Orologio.Tick, Sub()
                                          Dim Box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(Aperto) Aperto IsNot Form)
                                          If Box IsNot Nothing Then Titolo = Box.Text : Box.Close()
                                      End Sub
            Orologio.Start()
            Azione()
        End Using
        Return Titolo
    End Function

    Private Sub Clicca(ByVal Controllo As Control)
        ' OnClick is protected, so it is reached through reflection. This raises Click on a
        ' control that, unlike buttons and menu items, has no PerformClick.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controllo, {EventArgs.Empty})
    End Sub

    <Test> Public Sub Start_ListsAreasAndYears_ShowsOnlyTheMenu()
        Apri()
        Dim Aree = Form.CmbAree.Items.Cast(Of Object).Select(Function(Area) Form.CmbAree.GetItemText(Area))
        CollectionAssert.AreEquivalent({"Nuoto", "Palestra"}, Aree)
        Form.CmbAree.SelectedIndex = Aree.ToList().IndexOf("Palestra")
        Assert.AreEqual("A2", Form.CmbAree.SelectedValue)
        ' Ten years are expected, newest first, from Anno down to Anno - 9, with the current year
        ' shown.
        CollectionAssert.AreEqual(Enumerable.Range(0, 10).Select(Function(i) CStr(Anno - i)), Form.cmbAnno.Items.Cast(Of Object).Select(Function(x) CStr(x)))
        Assert.AreEqual(CStr(Anno), Form.cmbAnno.Text)
        For Each Controllo As Control In Form.Controls
            ' Of the form's top-level controls only MenuStrip1 may be visible; each control's name
            ' is the failure message.
            Assert.AreEqual(Controllo.Name = "MenuStrip1", Controllo.Visible, Controllo.Name)
        Next
    End Sub

    <Test> Public Sub AcquisisciHostName_GivesHostAndLoginWithOnlyLettersAndDigits()
        Dim Stringa As New SqlConnectionStringBuilder(Connessione)
        ' Any character other than an ASCII letter or digit becomes "_". The machine name stands
        ' in when the connection string sets no workstation ID.
        Dim Host As String = Regex.Replace(If(Stringa.WorkstationID = "", Environment.MachineName, Stringa.WorkstationID), "[^A-Za-z0-9]", "_")
        Apri()
        Assert.AreEqual(Host, Form.AcquisisciHostName(0))
        Assert.AreEqual(Host & Regex.Replace(Stringa.UserID, "[^A-Za-z0-9]", "_"), Form.AcquisisciHostName(1))
    End Sub

    <Test> Public Sub CreaView_CreatesAndReplacesTheView()
        Apri()
        ' The view name expected back is the prefix and the name joined by "_". The second call
        ' with the same names must replace the view, as 778 checks.
        Assert.AreEqual("bw_Aree", Form.CreaView("bw", "Aree", "SELECT Descrizi FROM Anagrafica_Aree WHERE Codice_Area = 'A1'"))
        Assert.AreEqual("Nuoto", Esegui("SELECT Descrizi FROM bw_Aree"))
        Form.CreaView("bw", "Aree", "SELECT Descrizi FROM Anagrafica_Aree WHERE Codice_Area = 'A2'")
        Assert.AreEqual("Palestra", Esegui("SELECT Descrizi FROM bw_Aree"))
    End Sub

    <Test> Public Sub Accessi_ShowsMonthlyCountsAndJanuaryByWeekdayAndTimeBand()
        Fasce()
        Dim L As Date = Lunedi(1)
        Presenza(1, L.AddHours(9))
        Presenza(2, L.AddHours(9))
        Presenza(3, L.AddDays(1).AddHours(18))
        Presenza(4, L.AddDays(6).AddHours(10))
        For i As Integer = 10 To 14
            Presenza(i, New Date(Anno, 3, 2, 10, 0, 0))
        Next
        Apri()
        Form.AccessiToolStripMenuItem.PerformClick()
        Assert.AreEqual("Numero accessi", Form.LblTitolo.Text)
        Assert.AreEqual("", Form.Gauge1.Labels(0).Text)
        ' With a peak of 5 (March), the scale stays at 100, and the dials hold the raw counts: 4
        ' in January, none in February, 5 in March. January's Tuesday and Sunday visits count too.
        Assert.AreEqual(100, Form.Gauge1.Scales(0).MaxValue)
        CollectionAssert.AreEqual({4, 0, 5}, {Form.Gauge1.Scales(0).Value, Form.Gauge2.Scales(0).Value, Form.Gauge3.Scales(0).Value})
        ' A month without data shows nothing after the colon, not 0.
        CollectionAssert.AreEqual({"Gennaio: 4", "Febbraio: ", "Marzo: 5"}, {Form.lblGen.Text, Form.lblFeb.Text, Form.lblMar.Text})
        Assert.AreEqual("Lunedi=2;Martedi=1;Domenica=1", Righe(Form.ChartControl2.DataSource))
        Assert.AreEqual("Mattina=3;Sera=1", Righe(Form.ChartControl1.DataSource))
        Assert.AreEqual("Settimana: Gennaio", Form.ChartControl2.Titles(0).Text)
        Assert.AreEqual("Fasce orarie: Gennaio", Form.ChartControl1.Titles(0).Text)
        Assert.IsTrue(Form.cmbAnno.Visible AndAlso Form.lblDic.Visible AndAlso Not Form.CmbAree.Visible)

        ' A peak of 100 or more puts the dials on an "x100" scale.
        For i As Integer = 100 To 249
            ' 150 attendances on 3 February (ids 100 to 249).
            Presenza(i, New Date(Anno, 2, 3, 9, 0, 0))
        Next
        Form.AccessiToolStripMenuItem.PerformClick()
        Assert.AreEqual("x100", Form.Gauge1.Labels(0).Text)
        Assert.AreEqual(10, Form.Gauge2.Scales(0).MaxValue)
        ' 150 on the x100 scale is expected as 2, a whole number, while Incassato at 824 keeps
        ' 0.5025 for 50.25.
        Assert.AreEqual(2, Form.Gauge2.Scales(0).Value)
        Assert.AreEqual("Febbraio: 150", Form.lblFeb.Text)
    End Sub

    <Test> Public Sub Incassato_ShowsMonthlyTakingsAndJanuaryByWeekday()
        Dim L As Date = Lunedi(1)
        ' Three takings: 120.50 and 79.50 on January's first Monday and Tuesday, and 50.25 on 3
        ' February. January's 200 gives the x100 scale, and 2 on the first dial.
        Esegui("INSERT INTO Incassi (ID_Incasso, Data_Incasso, Importo) VALUES (@p0, @p1, @p2), (@p3, @p4, @p5), (@p6, @p7, @p8)",
               1, L.AddHours(10), 120.5D, 2, L.AddDays(1), 79.5D, 3, New Date(Anno, 2, 3), 50.25D)
        Apri()
        Form.IncassatoToolStripMenuItem.PerformClick()
        Assert.AreEqual("Incassato", Form.LblTitolo.Text)
        Assert.AreEqual("x100", Form.Gauge1.Labels(0).Text)
        Assert.AreEqual(10, Form.Gauge1.Scales(0).MaxValue)
        CollectionAssert.AreEqual({2, 0.5025F, 0}, {Form.Gauge1.Scales(0).Value, Form.Gauge2.Scales(0).Value, Form.Gauge3.Scales(0).Value})
        CollectionAssert.AreEqual({"Gennaio: 200,00", "Febbraio: 50,25", "Marzo: "}, {Form.lblGen.Text, Form.lblFeb.Text, Form.lblMar.Text})
        Assert.AreEqual("Lunedi=120,50;Martedi=79,50", Righe(Form.ChartControl2.DataSource))
        Assert.AreEqual("Settimana: Gennaio", Form.ChartControl2.Titles(0).Text)
        ' The takings view hides the time-band chart.
        Assert.IsFalse(Form.ChartControl1.Visible)
    End Sub

    <Test> Public Sub Riempimento_ShowsTheChosenAreasFillAndJanuaryCoursesByFill()
        Corsi()
        Dim L As Date = Lunedi(1)
        For i As Integer = 1 To 30
            ' Thirty attendances on January's first Monday at 9:00: ids 1–10 for C1, 11–25 for C3
            ' and 26–30 for C2. Only the first 25 belong to area A1.
            Presenza(i, L.AddHours(9), If(i <= 10, "C1", If(i <= 25, "C3", "C2")))
        Next
        Apri()
        Form.CmbAree.SelectedValue = "A1"
        Form.RiempimentoToolStripMenuItem.PerformClick()
        ' Places per course in January: 5 for each Monday of the month. With 5 Mondays, Posti is
        ' 25.
        Dim Posti As Integer = 5 * Lunedi_Del_Mese(1)
        Assert.AreEqual("Riempimento corsi", Form.LblTitolo.Text)
        Assert.IsTrue(Form.CmbAree.Visible AndAlso Form.DataGridView1.Visible AndAlso Not Form.ChartControl2.Visible)
        ' Area A1 has two courses, so its 25 attendances are measured against 2 * Posti places.
        ' With Posti = 25 that is 25/50 = 50 on the dial.
        Assert.AreEqual(CSng(25 / (2 * Posti) * 100), Form.Gauge1.Scales(0).Value, 0.001)
        Assert.AreEqual("Gennaio: " & Format(25 / (2 * Posti), "0.00%"), Form.lblGen.Text)
        Assert.AreEqual("Febbraio: 0,00%", Form.lblFeb.Text)
        ' Per course, attendances * 100 / Posti, larger first: 15 for Nuoto libero, 10 for
        ' Acquagym. C2, of area A2, is not listed.
        Assert.AreEqual("Nuoto libero=" & Format(1500 / Posti, "0.00") & ";Acquagym=" & Format(1000 / Posti, "0.00"), Righe(Form.DataGridView1.DataSource))

        ' With no area to choose, the view shows its error and takes the wait cursor off.
        Esegui("DELETE FROM Anagrafica_Aree")
        ' Reopened so a new form reads the now empty area list; Apri replaces Form, and the
        ' disposed one is not touched again.
        Form.Dispose()
        Apri()
        Assert.AreEqual("Errore", Messaggio(AddressOf Form.RiempimentoToolStripMenuItem.PerformClick))
        ' The error path must leave the default cursor on the form.
        Assert.AreEqual(Cursors.Default, Form.Cursor)
    End Sub

    <Test> Public Sub Dial3_ShowsMarchInEachView()
        Fasce()
        Corsi()
        Dim Marzo As New Date(Anno, 3, 2, 10, 0, 0)
        For i As Integer = 1 To 3
            Presenza(i, Marzo, "C1")
        Next
        Esegui("INSERT INTO Incassi (ID_Incasso, Data_Incasso, Importo) VALUES (@p0, @p1, @p2)", 1, Marzo.AddDays(2), 30D)
        Apri()
        Form.AccessiToolStripMenuItem.PerformClick()
        ' Clicking the third dial switches the detail charts to March. Only the 2 March
        ' attendances and the 4 March taking fall there.
        Clicca(Form.GaugeControl3)
        Assert.AreEqual(Giorni(Marzo.DayOfWeek) & "=3", Righe(Form.ChartControl2.DataSource))
        ' A band with no attendances is still listed, with 0.
        Assert.AreEqual("Mattina=3;Sera=0", Righe(Form.ChartControl1.DataSource))
        Assert.AreEqual("Fasce orarie: Marzo", Form.ChartControl1.Titles(0).Text)

        Form.IncassatoToolStripMenuItem.PerformClick()
        Clicca(Form.GaugeControl3)
        Assert.AreEqual(Giorni(Marzo.AddDays(2).DayOfWeek) & "=30,00", Righe(Form.ChartControl2.DataSource))
        Assert.AreEqual("Settimana: Marzo", Form.ChartControl2.Titles(0).Text)

        Form.CmbAree.SelectedValue = "A1"
        Form.RiempimentoToolStripMenuItem.PerformClick()
        Clicca(Form.GaugeControl3)
        ' Three C1 attendances in March give 300 / (5 * March's Mondays). C3 follows with 0,00.
        Assert.AreEqual("Acquagym=" & Format(300 / (5 * Lunedi_Del_Mese(3)), "0.00") & ";Nuoto libero=0,00", Righe(Form.DataGridView1.DataSource))
    End Sub

    <Test> Public Sub Year_ChoosingAnotherYearReloadsTheView()
        Presenza(1, New Date(Anno - 1, 1, 5, 9, 0, 0))
        Presenza(2, New Date(Anno, 1, 5, 9, 0, 0))
        Presenza(3, New Date(Anno, 1, 6, 9, 0, 0))
        Apri()
        Form.AccessiToolStripMenuItem.PerformClick()
        Assert.AreEqual("Gennaio: 2", Form.lblGen.Text)
        ' Index 1 is the previous year, as the list runs newest first. Choosing it alone must
        ' reload the view, showing the one attendance of Anno - 1.
        Form.cmbAnno.SelectedIndex = 1
        Assert.AreEqual("Gennaio: 1", Form.lblGen.Text)
    End Sub

    <Test> Public Sub Exit_ClosesTheForm()
        Apri()
        Form.ExitToolStripMenuItem.PerformClick()
        ' The exit item must dispose the form, not just hide it.
        Assert.IsTrue(Form.IsDisposed)
    End Sub
End Class
