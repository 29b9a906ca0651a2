Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each form instance builds its own connection objects when it is constructed. They start
    ''' closed and with no connection string, so ConnectionString has to be set before Open, and a
    ''' command must not run on one that is still closed.
    ''' </summary>
    Dim dbConnection As New SqlConnection     'connessione con il database SA principale
    ''' <summary>
    ''' This is a separate connection object, so it can stay open or closed independently of the
    ''' other two.
    ''' </summary>
    Dim dbConnection1 As New SqlConnection
    Dim dbConnection2 As New SqlConnection    'connessione con database BWSCUOLA
    ''' <summary>
    ''' This is a Short, so it ranges from -32768 to 32767. It holds 0 until some code assigns it,
    ''' so a read before any assignment sees 0.
    ''' </summary>
    Dim TipoStatistica As Short

    ''' <summary>
    ''' InitializeComponent has to run first because it creates every control and component field
    ''' above. Any access to them before that call finds Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose always runs, even if releasing the components
        ' throws, so the form's own handle and base resources are still freed.
        Try
            ' When disposing is False the call comes from finalization, and managed objects such
            ' as the container must not be touched, so only the base class gets to clean up. The
            ' container is Nothing when the designer created no components that need one, which is
            ' why it is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call must come last because it tears down the form after the components it
            ' hosts have been released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
