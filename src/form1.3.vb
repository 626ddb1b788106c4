Imports ADODB
Imports System.Management
Partial Public Class form1
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region
End Class
