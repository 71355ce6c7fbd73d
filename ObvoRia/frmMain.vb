' Builds Word documents from an XML file the user picks: one intro document, then one document per
' row of each mapping's Objective table. The browse buttons fill the input and output paths, and
' the check button does the work. It fills template bookmarks whose names match intro IDs or data
' column names, fills any bookmark names still reported afterwards with a placeholder, and saves
' each document under the output path. Word.Kill runs after every check attempt and again when the
' form closes.
Imports SOLVETRA.COM.Office
Public Class frmMain

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        ' The text box may already hold a full file path from an earlier browse, not only a
        ' folder.
        opd.InitialDirectory = txtInput.Text
        If opd.ShowDialog() = DialogResult.OK Then
            txtInput.Text = opd.FileName
        End If
    End Sub

    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click

        ' Nothing runs unless the user confirms with OK; Cancel goes straight to the Finally
        ' block.
        Debug = lstProc
        Try
            If MsgBox("ยืนยันการตัดสินใจ", MsgBoxStyle.OkCancel, "") = MsgBoxResult.Ok Then
                Cursor = Cursors.WaitCursor
                CheckSchema()
                ' The XML is loaded after CheckSchema, and this list drives the per-objective loop
                ' below, while the intro loop reads IntroDataSet instead.
                Dim dsArray As List(Of ObjectMapping) = GetDataSetFromXML(txtInput.Text, "DataSet1")
                lstProc.Items.Clear()
                Dim wIntro As New Word(Application.StartupPath & "/template/intro.doc")
                Dim tblIntro As DataTable = IntroDataSet.Item(0).Tables(0)
                For Each row As DataRow In tblIntro.Rows
                    Dim IntroID As String = row("IntroID").ToString()
                    ' The bookmark name is "IntroID" plus the row's ID, so ID "3" writes Detail
                    ' into bookmark "IntroID3". Rows with an empty ID write nothing but are still
                    ' logged as pass.
                    If IntroID.Length > 0 Then wIntro.WriteByBookmark("IntroID" & row("IntroID"), row("Detail"))
                    lstProc.Items.Add(Log(row("IntroID"), Html2Text(row("Name")), "pass"))
                Next
                ' Every bookmark name still reported after the intro rows is filled with an empty
                ' string.
                For Each bKey As String In wIntro.GetBookMarksName()
                    wIntro.WriteByBookmark(bKey, "")
                Next
                ' The intro document is saved to the output path exactly as typed, such as
                ' "Output.doc".
                wIntro.SaveAs(txtOutput.Text)
                wIntro.Close()
                GC.Collect()
                Refresh()
                For Each objMap As ObjectMapping In dsArray
                    Dim tblObj As DataTable = objMap.Objective.Tables(0)
                    For rowIndex As Int16 = 0 To tblObj.Rows.Count - 1
                        Dim rowObj As DataRow = tblObj.Rows(rowIndex)

                        ' A fresh copy of the index template is opened for each objective row, so
                        ' no bookmark values carry over between documents.
                        Dim wIndex As New Word(Application.StartupPath & "/template/index.doc")
                        For colIndex As Int16 = 0 To tblObj.Columns.Count - 1
                            ' Null and empty values are skipped, as are columns with no bookmark
                            ' of the same name.
                            If Not IsDBNull(rowObj(colIndex)) AndAlso Not rowObj(colIndex) Is Nothing Then
                                If wIndex.Exists(tblObj.Columns(colIndex).ColumnName) Then
                                    Dim str As String = rowObj(colIndex).ToString()
                                    If str.Length > 0 Then wIndex.WriteByBookmark(tblObj.Columns(colIndex).ColumnName, str)
                                End If
                            End If

                        Next
                        Dim tblIndex As DataTable
                        'Index Cds
                        tblIndex = objMap.Index.Tables(0)
                        If Not tblIndex.Rows.Count = 0 Then
                            ' Only CDS rows with the current row's KpiIndex are listed. For
                            ' example, IndexID 1 and CdsName "X" give the line "1. X" followed by
                            ' a newline.
                            tblIndex.DefaultView.RowFilter = "KpiIndex='" & rowObj("KpiIndex") & "'"
                            Dim CdsName As New Text.StringBuilder()
                            For Each rowCds As DataRowView In tblIndex.DefaultView
                                CdsName.Append(String.Format("{0}. {1}{2}", rowCds("IndexID"), rowCds("CdsName"), vbNewLine))
                            Next
                            If wIndex.Exists("CdsName") Then wIndex.WriteByBookmark("CdsName", CdsName.ToString())
                        End If
                        'Index Ids
                        tblIndex = objMap.Index.Tables(1)
                        If Not tblIndex.Rows.Count = 0 Then
                            ' This is the same KpiIndex filter as above, but here each matching
                            ' row's columns go into the bookmarks that share their names.
                            tblIndex.DefaultView.RowFilter = "KpiIndex='" & rowObj("KpiIndex") & "'"
                            For Each rowCds As DataRowView In tblIndex.DefaultView
                                For colIndex As Int16 = 0 To tblIndex.Columns.Count - 1
                                    If Not IsDBNull(rowCds(colIndex)) Then
                                        If wIndex.Exists(tblIndex.Columns(colIndex).ColumnName) Then
                                            Dim str As String = rowCds(colIndex).ToString()
                                            If str.Length > 0 Then wIndex.WriteByBookmark(tblIndex.Columns(colIndex).ColumnName, str)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                        ' This third table gets no KpiIndex filter of its own, so its rows are
                        ' written into every objective's document.
                        tblIndex = objMap.Index.Tables(2)
                        If Not tblIndex.Rows.Count = 0 Then
                            For Each rowCds As DataRowView In tblIndex.DefaultView
                                For colIndex As Int16 = 0 To tblIndex.Columns.Count - 1
                                    If Not IsDBNull(rowCds(colIndex)) Then
                                        If wIndex.Exists(tblIndex.Columns(colIndex).ColumnName) Then
                                            Dim str As String = rowCds(colIndex).ToString()
                                            If str.Length > 0 Then wIndex.WriteByBookmark(tblIndex.Columns(colIndex).ColumnName, str)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                        ' Every bookmark name still reported after filling is set to "-", unlike
                        ' the intro, which uses an empty string.
                        For Each bKey As String In wIndex.GetBookMarksName()
                            wIndex.WriteByBookmark(bKey, "-")
                        Next
                        ' The KpiIndex is appended to the whole output path, so
                        ' "C:\out\Output.doc" with KpiIndex "K1" saves as
                        ' "C:\out\Output.docK1.doc".
                        wIndex.SaveAs(txtOutput.Text & rowObj("KpiIndex") & ".doc")
                        wIndex.Close()
                        System.Threading.Thread.Sleep(1000)
                        GC.Collect()
                        Refresh()
                    Next
                Next
                MsgBox("Generated Successful")

            End If
        Catch ex As Exception
            ' Shows one message box for the exception and one more for each inner exception in its
            ' chain.
            Do
                MsgBox(ex.Message & vbNewLine & ex.StackTrace)
                ex = ex.InnerException
            Loop Until ex Is Nothing
        Finally
            ' This runs on success, failure or cancel alike.
            Word.Kill()
            Cursor = Cursors.Default

        End Try

    End Sub
    Private Sub cmdBrowse2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse2.Click
        sfd.Filter = "Document File|*.doc"
        sfd.FileName = "Output.doc"
        sfd.InitialDirectory = txtOutput.Text
        If sfd.ShowDialog() = DialogResult.OK Then
            txtOutput.Text = sfd.FileName
        End If
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This is the same cleanup as after a check, repeated when the window closes.
        Word.Kill()
    End Sub

End Class
