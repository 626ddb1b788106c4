' Shows a drive picker dialog. On load, it lists each drive's type from the Scripting
' FileSystemObject in ComboBox2 and each root path from Directory.GetLogicalDrives in ComboBox3.
' It then joins the two lists by position into the ComboBox1 labels. Choosing an entry enables the
' button that closes the form. Cancel selects an added blank entry and sets the cancellation flag
' in MenuModule1. The caller reads ComboBox1 and ComboBox2 after ShowDialog returns.
Imports System.IO
Imports System.Security
Imports Scripting
Partial Public Class SearchForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'sets up variable for use in rest of program

    Dim bDirError As Boolean = False
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        'enables search button when a drive is selected
        Button1.Enabled = True
    End Sub
    
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Dim dselect As String
    ''' <summary>
    ''' Repeats the OnLoad enumeration but builds labels with the root first, such as "C:\ Local
    ''' Disk". It sets bDirError after the Try block, including after either caught exception.
    ''' </summary>
    Public Sub direrror()
        Try
           
            Dim drvs As String(), drv As String
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim fsObject As New FileSystemObject()
            Dim fsDrive As Drive
            Dim drvType As String
            Dim i As Integer

            ' om over alle drives
            For Each fsDrive In fsObject.Drives()
                ' DriveType is a numeric code, and each known value is turned into the label that
                ' the caller later compares against, such as "CDROM Drive".
                drvType = fsDrive.DriveType

                Select Case drvType
                    Case 1 'Removable disk
                        ComboBox2.Items.Add("Removable Disk")
                    Case 2 'Local disk
                        ComboBox2.Items.Add("Local Disk")
                    Case 3 'Network drive
                        ComboBox2.Items.Add("Network Drive")
                    Case 4 'CD-ROM Drive
                        ComboBox2.Items.Add("CDROM Drive")
                    Case 5 'RAM Drive
                        ComboBox2.Items.Add("RAMDrive")
                    Case Else
                        ComboBox2.Items.Add("Unknown")
                End Select

            Next
           
            fsObject = Nothing

            ' drvs returns an array of logical drives available for the system
            drvs = Directory.GetLogicalDrives
         
            For Each drv In drvs
                ComboBox3.Items.Add(drv)
            Next
          
          
            ' Entries are paired by index, so this relies on both enumerations returning the same
            ' drives in the same order.
            For i = 0 To ComboBox3.Items.Count - 1

                ComboBox1.Items.Add((ComboBox3.Items(i) & " ") & ComboBox2.Items(i))
                If ComboBox2.Items(i) = "Unknown" Then
                    ComboBox1.Items.RemoveAt(ComboBox1.Items.Count - 1)
                End If
            Next
            System.Windows.Forms.Cursor.Current = Cursors.Default


        Catch e As IOException
            Console.WriteLine("An I/O error occurs.")
        Catch e As SecurityException
            Console.WriteLine("The caller does not have the required permission.")

        End Try
        bDirError = True

    End Sub

    ''' <summary>
    ''' Fills the three lists before the dialog is shown, so the user sees the drive labels as soon
    ''' as it opens.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
          
            Dim drvs As String(), drv As String
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim fsObject As New FileSystemObject()
            Dim fsDrive As Drive
            Dim drvType As String
            Dim i As Integer

            ' om over alle drives
            For Each fsDrive In fsObject.Drives()
                drvType = fsDrive.DriveType

                Select Case drvType
                    Case 1 'Removable disk
                        ComboBox2.Items.Add("Removable Disk")
                    Case 2 'Local disk
                        ComboBox2.Items.Add("Local Disk")
                    Case 3 'Network drive
                        ComboBox2.Items.Add("Network Drive")
                    Case 4 'CD-ROM Drive
                        ComboBox2.Items.Add("CDROM Drive")
                    Case 5 'RAM Drive
                        ComboBox2.Items.Add("RAMDrive")
                    Case Else
                        ComboBox2.Items.Add("Unknown")
                End Select

            Next
           
            fsObject = Nothing

            ' drvs returns an array of logical drives available for the system
            drvs = Directory.GetLogicalDrives
         
            For Each drv In drvs

                ComboBox3.Items.Add(drv)
            Next
          
            ' With a local disk at C:\, i pairs "Local Disk" with "C:\" to give "Local Disk C:\",
            ' which driveselect later trims back to the root.
            For i = 0 To ComboBox2.Items.Count - 1

                ComboBox1.Items.Add((ComboBox2.Items(i) & " ") & ComboBox3.Items(i))
                ' An Unknown drive's label is added and then removed at once, so it never appears
                ' in ComboBox1.
                If ComboBox2.Items(i) = "Unknown" Then
                    ComboBox1.Items.RemoveAt(ComboBox1.Items.Count - 1)
                End If
            Next
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Catch ex As IOException
            ' Errors are only written to the console, and the form still opens with whatever items
            ' were added before the failure.
            Console.WriteLine("An I/O error occurs.")
        Catch ex As SecurityException
            Console.WriteLine("The caller does not have the required permission.")

        End Try
        
    End Sub
    ' Cancels drive selection
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The blank entries give ComboBox1 a selection too short for driveselect to take a drive
        ' from, so the reset drive value is kept.
        ComboBox1.Items.Add("")
        ComboBox2.Items.Add("")
        ComboBox1.SelectedItem = ""
        driveselectioncancelled()
        Me.Close()
    End Sub
End Class
