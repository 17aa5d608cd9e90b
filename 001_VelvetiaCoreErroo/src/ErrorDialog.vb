' Form shown for an error, whose two buttons answer it: setting DialogResult closes a modally
' shown form and returns Ignore for continue or Abort for quit to the caller of ShowDialog.
Imports System.ComponentModel

Public Class ErrorDialog

#Region "Constructor"

    Public Sub New()
        MyBase.New()        ' This call is required by the designer.

        InitializeComponent()       ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Public properties, methods, events"

    ''' <summary>
    ''' Holds the error details given to the dialog.
    ''' </summary>
    Public Property ExceptionObject() As ExceptionInfo

#End Region

#Region "Menu, Buttons handlers"

    Private Sub ErrorDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub ButContinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButContinue.Click
        Me.DialogResult = Windows.Forms.DialogResult.Ignore
    End Sub

    Private Sub ButQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

#End Region

End Class
