' The rules of frmMain's public helpers that the statements are built with.
Public Class HelperTests
    ''' <summary>
    ''' Created together with the fixture, so each test below calls the helpers on this one form
    ''' instance, which is never shown.
    ''' </summary>
    Private ReadOnly Form As New BWDashboard.frmMain

    <Test> Public Sub StringReplace_ReplacesEveryOccurrence()
        Assert.AreEqual("a_b_c", Form.StringReplace("a.b.c", ".", "_"))
        ' Each "a" becomes "aa" exactly once, giving "aaaa", so replaced text is not scanned again
        ' for further matches.
        Assert.AreEqual("aaaa", Form.StringReplace("aa", "a", "aa"))
        ' An empty search string leaves the input unchanged.
        Assert.AreEqual("abc", Form.StringReplace("abc", "", "_"))
        Assert.AreEqual("", Form.StringReplace("", "a", "_"))
    End Sub

    <Test> Public Sub Ctrl_Carattere_AcceptsOnlyLettersAndDigits()
        ' "b-" passes while "-" alone fails, so only the first character decides; 0 means accepted
        ' and 1 rejected.
        For Each Valido In {"0", "9", "A", "Z", "a", "z", "b-"}
            Assert.AreEqual(0, Form.Ctrl_Carattere(Valido), Valido)
        Next
        For Each NonValido In {"_", "-", ".", " ", "è", "", Nothing}
            Assert.AreEqual(1, Form.Ctrl_Carattere(NonValido), NonValido)
        Next
    End Sub

    <Test> Public Sub Num_SqlQ_ConvertsToFloat()
        ' Positive values get two spaces after the comma and negatives one, because the minus sign
        ' takes the sign space; the decimal is a period even under it-IT.
        Assert.AreEqual("Convert(Float,  12.5)", Form.Num_SqlQ(12.5))
        Assert.AreEqual("Convert(Float, -3)", Form.Num_SqlQ(-3))
        Assert.AreEqual(0, Form.Num_SqlQ(Nothing))
    End Sub

    <Test> Public Sub Data_SqlQ_And_Ora_SqlG_WriteLiterals()
        Assert.AreEqual("{d '2026-03-07'}", Form.Data_SqlQ(New Date(2026, 3, 7, 18, 30, 0)))
        Assert.AreEqual("Null", Form.Data_SqlQ(Nothing))
        ' Only the time is kept, placed on 1900-1-1 with unpadded month and day.
        Assert.AreEqual("'1900-1-1 14:05:09'", Form.Ora_SqlG(New Date(2026, 3, 7, 14, 5, 9)))
        Assert.AreEqual("Null", Form.Ora_SqlG(Nothing))
    End Sub
End Class
