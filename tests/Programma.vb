Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

<Assembly: Apartment(Threading.ApartmentState.STA)>

' Runs this assembly's NUnit tests in this process: frmMain_Load reads the connection string from
' the process's last argument.
Module Programma

    Function Main() As Integer
        ' The culture is fixed so that formatting checks do not depend on the machine's settings.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("it-IT")
        Dim Runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        Runner.Load(GetType(Programma).Assembly, New Dictionary(Of String, Object))
        ' The empty filter selects every test, and the null listener reports no progress while
        ' they run.
        Dim Risultato As ITestResult = Runner.Run(TestListener.NULL, TestFilter.Empty)
        Stampa(Risultato)
        Console.WriteLine("{0} passed, {1} failed", Risultato.PassCount, Risultato.FailCount)
        ' A run with zero passes also returns 1, so an assembly where no tests were found still
        ' counts as failed.
        Return If(Risultato.FailCount = 0 AndAlso Risultato.PassCount > 0, 0, 1)
    End Function

    ''' <summary>
    ''' Walks the result tree depth first and prints only the leaves, so the assembly and fixture
    ''' nodes never get a line of their own.
    ''' </summary>
    Sub Stampa(ByVal Risultato As ITestResult)
        If Risultato.HasChildren Then
            For Each Figlio As ITestResult In Risultato.Children
                Stampa(Figlio)
            Next
        Else
            Console.WriteLine("{0}: {1} {2}", Risultato.ResultState.Status, Risultato.FullName, Risultato.Message)
        End If
    End Sub

End Module
