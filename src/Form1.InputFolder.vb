Imports System.IO
Imports System.Data.SqlClient
Imports Aspose.Words
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function PdfToWord(ByVal sPdf As String, ByVal OutDoc As String) As Boolean
        ' The source PDF is loaded from sPdf.
        Dim Adoc As Aspose.Pdf.Document = New Aspose.Pdf.Document(sPdf)
        Adoc.Save(OutDoc, Aspose.Pdf.SaveFormat.Doc)
        Return True
    End Function

    Private Sub BCmdIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdIn.Click
        ' Only an existing folder can be picked.
        FD.ShowNewFolderButton = False
        If CmbClass.SelectedIndex = 0 Then
            FD.Description = "请指定待合并的文件所在的主目录，其下含有仅含有12个二级子文件夹。"
        ElseIf CmbClass.SelectedIndex = 1 Then
            FD.Description = "请指定整理/处理地籍Excel文件所在的文档的上上级主目录。"
        End If
        ' On Error Resume Next stays in force for the rest of this handler, so later failures also
        ' fall through to the next line.
        On Error Resume Next
        FD.ShowDialog()
        ' Cancelling the dialog raises no error. SelectedPath then keeps its previous value, which
        ' is copied to LIn again.
        If Err.Number <> 0 Then
            Beep()
            Exit Sub
        End If
        LIn.Text = FD.SelectedPath
        ' Dir returns "" for a missing folder, so Do is enabled only when both the input and
        ' output folders exist.
        BCmdDo.Enabled = ((Dir(LOut.Text, FileAttribute.Directory) <> "") And (Dir(LIn.Text, FileAttribute.Directory) <> ""))
        ' The output overlaps when it is the input folder or lies inside it. With input "D:\Land"
        ' and output "D:\Land\Out", InStr returns 1. The output then moves to the Windows Temp
        ' folder so results are not written inside the tree being read.
        If LIn.Text <> "" And InStr(LOut.Text & Path.DirectorySeparatorChar, LIn.Text & Path.DirectorySeparatorChar) = 1 Then
            LOut.Text = Environ("windir") & "\Temp"
            If Dir(LOut.Text, FileAttribute.Directory) = "" Then
                System.IO.Directory.CreateDirectory(LOut.Text)
            End If
            ' This is re-checked because LOut has just changed.
            BCmdDo.Enabled = ((Dir(LOut.Text, FileAttribute.Directory) <> "") And (Dir(LIn.Text, FileAttribute.Directory) <> ""))
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim R As MsgBoxResult
        ' DefaultButton2 makes Cancel the default, so pressing Enter does not close the program.
        R = MsgBox("关闭程序？", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, "消息")
        If R = MsgBoxResult.Cancel Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

End Class
