' Starts the program and runs a new form1 as its main window.
Option Strict Off
Option Explicit On
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Partial Public Class form1
    Inherits System.Windows.Forms.Form

    <System.STAThread()> Public Shared Sub Main()
        ' Blocks until that form closes, and then Main returns.
        System.Windows.Forms.Application.Run(New form1)
    End Sub

End Class
