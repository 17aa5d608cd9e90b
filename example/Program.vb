Imports System.Windows.Forms
Imports Velvetia.Core.Erroo

''' <summary>
''' Example caller: every unhandled exception of the form reaches the error handler.
''' </summary>
Module Program

    ''' <summary>
    ''' LoadFromXml runs before the handler is attached and before the form opens, so the configured
    ''' settings are in place for the first exception that reaches ErrorHandler.OnThreadException.
    ''' </summary>
    Sub Main()
        Config.LoadFromXml()
        AddHandler Application.ThreadException, AddressOf ErrorHandler.OnThreadException
        Application.Run(New MainForm)
    End Sub

End Module

Public Class MainForm
    Inherits Form

    Private TxtMessage As New TextBox With {.Left = 10, .Top = 10, .Width = 260, .Text = "Something went wrong"}
    Private WithEvents ButThrow As New Button With {.Left = 10, .Top = 40, .Width = 260, .Text = "Throw an exception"}

    Public Sub New()
        Text = "Example"
        ClientSize = New System.Drawing.Size(280, 75)
        Controls.Add(TxtMessage)
        Controls.Add(ButThrow)
    End Sub

    Private Sub ButThrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButThrow.Click
        ' The text box contents become the exception message, so the user can vary what the report
        ' shows; the exception leaves the Click handler and is raised as
        ' Application.ThreadException.
        Throw New InvalidOperationException(TxtMessage.Text)
    End Sub

End Class
