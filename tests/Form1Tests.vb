''' <summary>
''' Drives the real Form1 as a user would, against the SQL Server stand-in of stubs/ serving
''' stubs/sample.sql on port 14331.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Runs once, before the first test uses the class, so every test shares one server that loads
    ''' sample.sql from the test output folder and listens on loopback port 14331.
    ''' </summary>
    Shared Sub New()
        ' Main loops on accepting clients and never returns, so it runs on a background thread
        ' that does not keep the test process alive.
        Dim othread As New Threading.Thread(Sub() SqlServer.SqlServer.Main(New String() {"WSS_Content", "wssadmin", "P@ssw0rd", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.sql"), "14331"}))
        othread.IsBackground = True
        othread.Start()
        ' A fixed wait for the script to load and the listener to start, since nothing signals
        ' readiness.
        Threading.Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' A shown Form1 with the login typed in.
    ''' </summary>
    Private Function NewForm(ByVal sServer As String, ByVal sPassword As String) As Form1
        ' Show creates the form's controls before they are filled in. The database and user always
        ' match the server's arguments, so only sServer and sPassword decide whether the login
        ' succeeds.
        Dim frm As New Form1
        frm.Show()
        frm.txtServer.Text = sServer
        frm.txtDataBase.Text = "WSS_Content"
        frm.txtUser.Text = "wssadmin"
        frm.txtPassword.Text = sPassword
        Return frm
    End Function

    ''' <summary>
    ''' The second case is refused by the server's login check and the third reaches port 14339,
    ''' where nothing listens, yet both expect the same failure text.
    ''' </summary>
    <Theory>
    <InlineData("127.0.0.1,14331", "P@ssw0rd", "Conectted to database.")>
    <InlineData("127.0.0.1,14331", "wrong", "Connection fails.")>
    <InlineData("127.0.0.1,14339", "P@ssw0rd", "Connection fails.")>
    Public Sub ConnectShowsWhetherTheLoginWorks(ByVal sServer As String, ByVal sPassword As String, ByVal sStatus As String)
        Dim frm As Form1 = NewForm(sServer, sPassword)

        Try
            frm.cmdConnect.PerformClick()

            Assert.Equal(sStatus, frm.lblConnectionStatus.Text)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FilterShowsTheMatchingRowsInLeafNameOrder()
        Dim frm As Form1 = NewForm("127.0.0.1,14331", "P@ssw0rd")

        Try
            frm.txtNameFilter.Text = "-200"
            frm.txtExtensions.Text = "csv,pdf"
            frm.cmdFilter.PerformClick()

            Dim lsRows As New List(Of String)

            For Each ors As DataGridViewRow In frm.dgvResults.Rows
                If ors.IsNewRow = False Then
                    lsRows.Add(String.Join("|", CType(ors.DataBoundItem, Data.DataRowView).Row.ItemArray))
                End If
            Next

            ' Each row is its item array joined with "|", so the query's column order matters;
            ' budget-2007.csv comes before budget-2008.csv, as the leaf-name order requires.
            Assert.Equal(New String() {"5|Shared Documents/Archive|budget-2007.csv|26|csv", "2|Shared Documents|budget-2008.csv|41|csv"}, lsRows)
            ' The filter is expected to close its connection once the grid is filled.
            Assert.Equal("Connection Closed", frm.lblConnectionStatus.Text)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExportWritesTheSelectedDocumentsIntoThePickedFolder()
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sFolder)
        ' This file is longer than the export that replaces it, so leftover bytes at its end would
        ' fail the content check below.
        File.WriteAllText(Path.Combine(sFolder, "report-2008.txt"), "An older export, longer than the document itself.")

        Dim frm As Form1 = NewForm("127.0.0.1,14331", "P@ssw0rd")
        ' A Forms timer ticks on the UI thread, so it keeps firing while the modal dialogs run
        ' their message loops.
        Dim otimer As New Timer
        Dim lsCaptions As New List(Of String)

        Try
            frm.txtNameFilter.Text = "report"
            frm.txtExtensions.Text = "txt"
            frm.cmdFilter.PerformClick()

            ' Both documents and the grid's empty new row.
            For Each ors As DataGridViewRow In frm.dgvResults.Rows
                ors.Selected = True
            Next

            frm.fbdSelectDestination.SelectedPath = sFolder

            ' The folder dialog, then the message box, are accepted as they open, their captions kept.
            otimer.Interval = 300
            AddHandler otimer.Tick, Sub()
                                        For Each ofrm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                            If ofrm IsNot frm Then
                                                lsCaptions.Add(ofrm.Text)
                                                ofrm.AcceptButton.PerformClick()
                                            End If
                                        Next
                                    End Sub
            otimer.Start()

            frm.cmdExports.PerformClick()

            ' Two files: report-2008.txt replaced and report-2007.txt added, with nothing written
            ' for the grid's empty new row.
            Assert.Equal(2, Directory.GetFiles(sFolder).Length)
            Assert.Equal("Quarterly report 2007" & vbCrLf, File.ReadAllText(Path.Combine(sFolder, "report-2007.txt")))
            Assert.Equal("Quarterly report 2008" & vbCrLf & "Sales grew in every region." & vbCrLf, File.ReadAllText(Path.Combine(sFolder, "report-2008.txt")))

            ' With a mistyped password the export's connection fails, and a message box must say so.
            lsCaptions.Clear()
            ' Only the password changes; the folder path stays selected for the second export.
            frm.txtPassword.Text = "wrong"
            frm.cmdExports.PerformClick()

            Assert.Contains("RALTAVIO WSS 3 Files Restorer", lsCaptions)
        Finally
            otimer.Dispose()
            frm.Close()
            ' The recursive delete also removes the exported files.
            Directory.Delete(sFolder, True)
        End Try
    End Sub
End Class
