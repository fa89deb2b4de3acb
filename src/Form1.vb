' A Windows form that connects to a SQL Server database, lists rows of the AllDocs table filtered
' by name and extension, and writes the stored content of the selected rows to files in a chosen
' folder. All handlers share the single connection field. Each button handler first closes any
' previous connection, opens a new one from the text boxes, and closes it again in its Finally
' block. The result grid links the two steps: its first column carries the Id that the export
' looks up in AllDocStreams.
Imports System.Data.SqlClient
Imports System.IO
Public Class Form1

    ''' <summary>
    ''' Global conection sql storage.
    ''' </summary>
    ''' <remarks></remarks>
    Dim ocon As SqlConnection = Nothing

    Private Sub cmdConnect_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles cmdConnect.Click

        ' Closing first means the previous connection object is disposed before the field is
        ' replaced.
        CleanConnection()

        DoConnection()
    End Sub

    ''' <summary>
    ''' Failures are not rethrown: the connection is cleaned and only the status label changes, so
    ''' callers carry on and later errors surface in their own Catch blocks.
    ''' </summary>
    Private Sub DoConnection()

        Try

            Dim ocsb As New SqlConnectionStringBuilder

            ocsb.DataSource = txtServer.Text
            ocsb.InitialCatalog = txtDataBase.Text

            If chkIntegrated.Checked = True Then
                ocsb.IntegratedSecurity = True
            Else
                ocsb.UserID = txtUser.Text
                ocsb.Password = txtPassword.Text
            End If

            ocsb.ApplicationName = "RALTAVIO"

            ocon = New SqlConnection(ocsb.ConnectionString)

            If ocon.State <> ConnectionState.Open Then
                ocon.Open()
            End If

            lblConnectionStatus.Text = "Conectted to database."

        Catch ex As Exception
            CleanConnection()

            lblConnectionStatus.Text = "Connection fails."
        End Try

    End Sub

    Private Sub cmdFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFilter.Click

        CleanConnection()

        DoConnection()

        Dim ocmd As SqlCommand = Nothing
        Dim odt As DataTable = Nothing

        Try
            ocmd = New SqlCommand("Select Id, DirName, LeafName, Size, Extension From AllDocs Where ", ocon)

            ocmd.CommandType = CommandType.Text

            With ocmd
                ' LeafName is matched as a substring, so an empty name filter matches every
                ' non-null LeafName.
                .CommandText = .CommandText & " LeafName like '%' + @NameFilter + '%' and Extension in ("
                ' Each comma-separated item becomes one parameter, e.g. "doc,pdf" builds
                ' "Extension in (@Ext0, @Ext1)" with values "doc" and "pdf". Items are not
                ' trimmed, and an empty box yields the single value "".
                Dim extensions() As String = txtExtensions.Text.Split(","c)
                For i As Integer = 0 To extensions.Length - 1
                    If i > 0 Then
                        .CommandText = .CommandText & ", "
                    End If
                    .CommandText = .CommandText & "@Ext" & i.ToString
                    .Parameters.AddWithValue("@Ext" & i.ToString, extensions(i))
                Next
                .CommandText = .CommandText & ") Order by LeafName Asc"
                .Parameters.AddWithValue("@NameFilter", txtNameFilter.Text)

            End With

            odt = New DataTable

            ' Load reads every row into the table, so the grid does not depend on the connection
            ' that is closed in Finally.
            odt.Load(ocmd.ExecuteReader())

            dgvResults.DataSource = odt

            If IsNothing(odt) = False Then
                odt.Dispose()
            End If

            odt = Nothing

        Catch ex As Exception
            MessageBox.Show("Filter fails: " & ex.Message, "RALTAVIO WSS 3 Files Restorer", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If IsNothing(ocmd) = False Then
                ocmd.Dispose()
            End If

            ocmd = Nothing

            If IsNothing(odt) = False Then
                odt.Dispose()
            End If

            odt = Nothing

            CleanConnection()

            GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Safe to call repeatedly because a Nothing field is skipped, which is why every handler and
    ''' the form closing call it unconditionally.
    ''' </summary>
    Private Sub CleanConnection()

        If IsNothing(ocon) = False Then
            If ocon.State <> ConnectionState.Closed Then
                ocon.Close()
            End If

            ocon.Dispose()

        End If

        ocon = Nothing

        lblConnectionStatus.Text = "Connection Closed"
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CleanConnection()
    End Sub

    Private Sub cmdExports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExports.Click
        CleanConnection()

        DoConnection()

        Dim ocmd As SqlCommand = Nothing
        Dim ofs As FileStream = Nothing
        Dim bRestored As Boolean = False

        Try

            Dim RestDlg As DialogResult = fbdSelectDestination.ShowDialog()

            ' Only an accepted folder dialog starts the export; a cancel reaches the success check
            ' with nothing restored and shows no message.
            If RestDlg = Windows.Forms.DialogResult.OK Or RestDlg = Windows.Forms.DialogResult.Yes Then

                For Each ors As DataGridViewRow In dgvResults.SelectedRows

                    ' Column 0 holds Id, because the filter query selects Id first.
                    If IsNothing(ors.Cells(0).Value) = False Then

                        If IsNothing(ocmd) = False Then
                            ocmd.Dispose()
                        End If

                        ocmd = Nothing

                        ' The join supplies LeafName, which becomes the output file name.
                        ocmd = New SqlCommand("Select adc.Content, adc.Size, ad.Extension, ad.LeafName From AllDocStreams adc inner join AllDocs ad on ad.Id = adc.Id Where adc.Id=@Id", ocon)

                        ocmd.CommandType = CommandType.Text

                        ocmd.Parameters.AddWithValue("@Id", ors.Cells(0).Value.ToString)

                        Dim odrStreamContent As SqlDataReader = Nothing

                        odrStreamContent = ocmd.ExecuteReader

                        While odrStreamContent.Read


                            ' An existing file is deleted because FileMode.CreateNew throws if the
                            ' file exists. Two selected rows with the same LeafName therefore
                            ' leave only the one written last.
                            If File.Exists(fbdSelectDestination.SelectedPath & "\" & odrStreamContent("LeafName").ToString) = True Then
                                File.Delete(fbdSelectDestination.SelectedPath & "\" & odrStreamContent("LeafName").ToString)
                            End If

                            If IsNothing(ofs) = False Then
                                ofs.Dispose()
                            End If
                            ofs = Nothing

                            ofs = New FileStream(fbdSelectDestination.SelectedPath & "\" & odrStreamContent("LeafName").ToString, FileMode.CreateNew)

                            ' Writes Size bytes of Content. Size comes from AllDocStreams and is
                            ' converted through its string form to Int32.
                            ofs.Write(DirectCast(odrStreamContent("Content"), Byte()), 0, Convert.ToInt32(odrStreamContent("Size").ToString))
                            ofs.Flush()
                            ofs.Close()
                            ' Set once any file is written, so the success message needs at least
                            ' one restored file.
                            bRestored = True
                        End While

                        odrStreamContent.Close()
                        odrStreamContent = Nothing
                    End If
                Next

            End If

            If bRestored = True Then
                MessageBox.Show("Restoration process sucessful!!!", "RALTAVIO WSS 3 Files Restorer", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ' Any exception stops the remaining rows, and files already written stay in the
            ' folder.
            MessageBox.Show("Restoration process fails: " & ex.Message, "RALTAVIO WSS 3 Files Restorer", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If IsNothing(ocmd) = False Then
                ocmd.Dispose()
            End If

            ocmd = Nothing

            If IsNothing(ofs) = False Then
                ofs.Dispose()
            End If

            ofs = Nothing

            CleanConnection()
        End Try
    End Sub
End Class
