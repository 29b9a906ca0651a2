Imports System.Data.SqlClient

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '*************************************************
    'Nome :		AcquisisciHostName
    'Scopo: 	Funzione che restituisce il nome della macchina e il nome dell'utente
    '           'sulla macchina
    '
    'Input:		Nessuno
    '
    'Ouput:		NomeHostUtente	Nome della macchina ed utente su macchina
    '*************************************************	
    Public Function AcquisisciHostName(ByVal op) As String
        Dim sqlTxt As String
        Dim NomeHostUtente As String
        Dim NomeHostUtente_S As String
        Dim cr As SqlCommand
        Dim dr As SqlDataReader
        Dim da As SqlDataAdapter = New SqlDataAdapter
        Dim ctrlC As Integer
        Dim i As Integer

        cr = New SqlCommand()

        Try
            cr.Connection = dbConnection
            cr.CommandType = CommandType.Text
            Select Case op
                'se 0 allora ricava solo il nome della macchina
                Case 0
                    sqlTxt = "SELECT Host_Name() AS NomeHost"
                    'se 1 allora ricava SOLO il nome macchina e nome utente
                Case 1
                    ' The login name is appended to the host name with no separator between them.
                    sqlTxt = "SELECT Host_Name()+SUser_SName() AS NomeHost"
            End Select
            cr.CommandText = sqlTxt
            da.SelectCommand = cr
            dr = da.SelectCommand.ExecuteReader()
            ' The query returns a single row, so the last value read is the only one.
            While dr.Read()
                NomeHostUtente = CStr(dr(0))
            End While
            ' The reader must be closed before another command can run on this connection.
            dr.Close()

            'dalle stringhe acquisite elimina i caratteri non validi
            For i = 1 To Len(NomeHostUtente)
                NomeHostUtente_S = Mid(NomeHostUtente, i, 1)
                ctrlC = Ctrl_Carattere(NomeHostUtente_S)
                If ctrlC = 1 Then NomeHostUtente = StringReplace(NomeHostUtente, NomeHostUtente_S, "_")
            Next

            AcquisisciHostName = NomeHostUtente
        Catch myEx As ApplicationException
            MsgBox(myEx.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Errore")
            AcquisisciHostName = ""
        End Try

    End Function
    '******************************************************************
    'Nome : StringReplace
    'Scopo : Funzione che effettua una sostituzione in una stringa
    '
    'Ingresso : sString =  stringa principale
    '           sSearch = stringa da ricercare
    '           sReplace = stringa da sostituire
    '
    'Uscita : sString = stringa passata al procedimento cosi come è uscita
    '******************************************************************	
    Public Function StringReplace(ByVal sString As String, _
                        ByVal sSearch As String, _
                        ByVal sReplace As String) As String

        Dim nSearchLoc As Integer

        ' An empty string or an empty search text returns the input unchanged.
        If sString <> "" And sSearch <> "" Then

            nSearchLoc = InStr(sString, sSearch)
            Do While nSearchLoc > 0

                ' InStr is 1-based and Substring is 0-based, hence the minus one.
                sString = sString.Substring(0, nSearchLoc - 1) & _
                    sReplace & _
                    Mid$(sString, nSearchLoc + Len(sSearch))

                ' The search restarts after the inserted text, so a replacement containing the
                ' search text is not matched again and the loop ends.
                nSearchLoc = InStr(nSearchLoc + Len(sReplace), sString, sSearch)

            Loop

        End If
        StringReplace = sString

    End Function
    '*************************************************
    'Nome : CTRL_CARATTERE
    'Scopo:	Funzione che controlla se l'input passato
    '       al programma che gestisce una struttura
    '       puo' andar bene per la creazione di un nome
    '       in oggetti e tabelle.
    '       Accetta i valori 'A-Z' 'a-z' '0-9' e riconosce
    '       eventuali altri carattere non validi
    '
    'Ingresso:		a	carattere in ingresso
    'Uscita: 			c	indica stato ritornato
    '				0	nessun problema con nome inserito
    '				1	carattere non valido o campo in ingresso vuoto
    '*************************************************	
    Public Function Ctrl_Carattere(ByVal a) As Integer

        Dim c As Short

        Try
            If IsNothing(a) Then
                Ctrl_Carattere = 1
                Exit Function
            End If

            'se il carattere è nullo setta il campo a 1
            If Len(a) = 0 Then
                Ctrl_Carattere = 1
                Exit Function
            End If
            'considera il primo carattere
            c = Asc(a)
            'controlla caratteri che vanno dallo 0 al 9
            If c >= 48 And c <= 57 Then
                Ctrl_Carattere = 0
                Exit Function
            End If
            'controlla caratteri maiuscoli 
            If c >= 65 And c <= 90 Then
                Ctrl_Carattere = 0
                Exit Function
            End If
            'controlla caratteri minuscoli
            If c >= 97 And c <= 122 Then
                Ctrl_Carattere = 0
                Exit Function
            End If
            ' Anything else counts as invalid, including "_", "-", "." and accented letters.
            ' Replacing an existing "_" with "_" leaves it unchanged.
            Ctrl_Carattere = 1
        Catch myEx As ApplicationException
            MsgBox(myEx.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Errore")
        End Try
    End Function

    '*************************************************
    'Nome:		CreaView
    'Scopo:	Funzione che genera una View
    '
    'Input:		NomeUtente	Nome utente prelevato dall'host
    '			NomeView 	Nome della view da creare
    '			sql		Testo sql della view
    'Output:	Restituisce il nome della view
    '*************************************************
    Public Function CreaView(ByVal NomeUtente As String, _
    ByVal NomeView As String, _
    ByVal sql As String, _
    Optional ByVal RefreshObj As Boolean = False) As Object

        Dim sqlTxt As String
        Dim sqlTxt2 As String
        Dim comm As SqlCommand
        Dim NomeChiave As String

        comm = New SqlCommand

        comm.Connection = dbConnection
        comm.CommandType = CommandType.Text

        'creo il nome della view
        NomeChiave = Trim(NomeUtente) & "_" & Trim(NomeView)

        'cancella la eventuale view esistente
        sqlTxt = ""
        sqlTxt = sqlTxt & "if exists (select * from sysobjects where id = object_id('"
        sqlTxt = sqlTxt & NomeChiave
        ' The type check limits the drop to a view, so a table with the same name is left alone.
        sqlTxt = sqlTxt & "') and sysstat & 0xf = 2) " & vbCrLf
        sqlTxt = sqlTxt & "drop view " & NomeChiave

        'cancello la eventuale view se è stata già creata senza andare in errore    
        comm.CommandText = sqlTxt
        ' CREATE VIEW fails if the name already exists, and it must be alone in its batch, so the
        ' drop runs as a separate command first.
        comm.ExecuteNonQuery()


        'ricrea la view
        sqlTxt2 = ""
        sqlTxt2 = sqlTxt2 & "CREATE VIEW "
        sqlTxt2 = sqlTxt2 & NomeChiave & " AS "

        sqlTxt2 = sqlTxt2 & sql

        comm.CommandText = sqlTxt2
        comm.ExecuteNonQuery()

        CreaView = NomeChiave

    End Function


    Public Function Num_SqlQ(ByVal Numero) As Object

        Dim x As String
        Dim intPosDec As Short

        If IsNothing(Numero) Then
            Num_SqlQ = 0
        Else
            ' Str puts a leading space before positive numbers, so 12.5 gives "Convert(Float,
            ' 12.5)".
            x = Str(Numero)
            'l'elemento del paney Grafico accetta come separatore decimale
            'SOLO il '.' invece di ','
            intPosDec = InStr(x, ",")
            ' Only the first comma is replaced.
            If (intPosDec > 0) Then
                Mid(x, intPosDec, 1) = "."
            End If
            Num_SqlQ = "Convert(Float, " & x & ")"
        End If

    End Function


End Class
