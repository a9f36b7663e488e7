' Substitutes text in workbook cells using key|value pairs, one pair per line, read from the
' TReplace text box. For each pair, it searches the first sheet of Wrk and, when si is zero or
' more, sheet si of WrkExcel. In each cell found, every occurrence of the key is replaced with the
' value. On Error Resume Next means a failing step is skipped rather than raised.
Imports Aspose.Cells
Imports Aspose.Words
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function ReplaceSheet(ByRef Wrk As Workbook, Optional ByVal ReplaceOne As Boolean = False, Optional ByRef WrkExcel As Workbook = Nothing, Optional ByVal si As Integer = -1, Optional sFile As String = "")
        On Error Resume Next
        Dim Fnd As New Aspose.Cells.FindOptions
        ' The key is matched as literal text, as Replace below substitutes it.
        Fnd.RegexKey = False
        Fnd.LookInType = Aspose.Cells.LookInType.Values
        Fnd.LookAtType = Aspose.Cells.LookAtType.Contains
        Dim Rge As Aspose.Cells.CellArea
        Rge.StartRow = 0
        Rge.StartColumn = 0
        ' The search only covers rows 0–100 and columns 0–20, which is A1:U101.
        Rge.EndRow = 100
        Rge.EndColumn = 20
        Fnd.SetRange(Rge)
        Dim Cll As Aspose.Cells.Cell = Nothing
        ' Splitting on both CRLF and LF gives one entry per line for either line ending. A blank
        ' line gives an empty key.
        Dim vSV() As String = TReplace.Text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
        Dim vUp As Integer = vSV.GetUpperBound(0)
        Dim searchKey As String = ""
        Dim bFind As Boolean = False
        For I As Integer = 0 To vUp
            Dim sKV As String = vSV(I)
            Dim vkv() As String = sKV.Split("|")
            searchKey = vkv(0)
            If (Not Wrk Is Nothing) Then
                Cll = Nothing
                Do
                    ' Passing the previous Cll makes Find resume after that cell. Nothing starts
                    ' the search at the area's top-left corner.
                    Cll = Wrk.Worksheets(0).Cells.Find(searchKey, Cll, Fnd)
                    If (Not Cll Is Nothing) Then
                        Dim ssvv As String = Cll.Value
                        ssvv = Replace(ssvv, vkv(0), vkv(1))
                        Cll.Value = ssvv
                        bFind = True
                    End If
                    Application.DoEvents()
                Loop While (Not Cll Is Nothing) And (ReplaceOne = False)
            End If
            ' WrkExcel must be supplied whenever si is zero or more.
            If (si >= 0) Then
                Cll = Nothing
                Do
                    Cll = WrkExcel.Worksheets(si).Cells.Find(searchKey, Cll, Fnd)
                    If (Not Cll Is Nothing) Then
                        Dim ssvv As String = Cll.Value
                        ssvv = Replace(ssvv, vkv(0), vkv(1))
                        Cll.Value = ssvv
                        Cll.StringValue.Replace(Cll.Value, ssvv)
                        bFind = True
                    Else
                        ' When the search finds nothing more on a sheet with this name, the pair
                        ' is still applied to the zero-based cell (2, 6), which is G3.
                        If WrkExcel.Worksheets(si).Name = "宅基地信息" Then
                            bFind = True
                            Dim ssvv As String = WrkExcel.Worksheets(si).Cells(2, 6).Value
                            ssvv = Replace(ssvv, vkv(0), vkv(1))
                            WrkExcel.Worksheets(si).Cells(2, 6).Value = ssvv
                            bFind = True
                        End If
                    End If
                    Application.DoEvents()
                Loop While (Not Cll Is Nothing) And (ReplaceOne = False)
            End If
            Application.DoEvents()
        Next

    End Function
End Class
