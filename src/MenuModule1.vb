''' <summary>
''' Holds what the user picked in modal dialogs in module-level fields, which other code reads
''' through getter functions after each dialog closes. driveselect sets the drive and CD-ROM flag.
''' setcatalogname sets the catalog name.
''' </summary>
Module MenuModule1
#Region "Dialogues taken from other sections"
    Dim selecteddrive As String
    Dim catalogname As String

    Dim directorycancelled As Boolean = False
    Dim cdromselected As Boolean = False
    Public Sub driveselect() 'Drive selection
        ' Both values are reset first, so a closed or cancelled dialog does not leave the previous
        ' choice behind.
        cdromselected = False
        selecteddrive = ""
        Dim selectdrive As New SearchForm
        selectdrive.ShowDialog()
        Dim selecteditem As String = selectdrive.ComboBox1.SelectedItem
        selectdrive.ComboBox2.SelectedIndex = selectdrive.ComboBox1.SelectedIndex
        If selectdrive.ComboBox2.SelectedItem = "CDROM Drive" Then
            cdromselected = True
        End If
        If selecteditem IsNot Nothing AndAlso selecteditem.Length >= 3 Then
            ' Keeps the last three characters, the drive root at the end of each SearchForm label;
            ' "Local Disk C:\" (14 characters) loses 11 and leaves "C:\".
            selecteddrive = selecteditem.Remove(0, selecteditem.Length - 3)
        End If
        selectdrive.Dispose()
    End Sub

    Public Function chosendrive() As String 'Sends chosen drive back to files
        Return selecteddrive
    End Function
    Public Sub setcatalogname() 'Brings up catalog name form and then assigns value to variable
        Dim newcatalogname As New catalognameform
        newcatalogname.ShowDialog()
        catalogname = newcatalogname.TextBox1.Text
        newcatalogname.Dispose()

    End Sub
    Public Function getcatalogname() 'Sends catalog name back to files
        Return catalogname
    End Function
    Public Function driveselectioncancelled()
        ' The flag is set before it is returned, so the result is always True.
        directorycancelled = True
        Return directorycancelled
    End Function
    Public Function getcdromstate()
        Return cdromselected
    End Function
#End Region
End Module
