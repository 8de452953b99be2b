' Help dialog with two link labels that each open a fixed web address through Process.Start, and a
' button that closes the form. The load handler does nothing.
Option Strict On
Option Explicit On

Imports System.Diagnostics
Public Class frmHelp

    Private Sub frmHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The address is handed to the shell as given, and the shell decides which program opens it.
    ''' </summary>
    Private Sub lblWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblWebSite.LinkClicked
        Process.Start("www.webvendor.example/documentation.php")
    End Sub

    Private Sub lblLicence_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLicence.LinkClicked
        Process.Start("www.webvendor.example/download.php")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
