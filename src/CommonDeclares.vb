Module CommonDeclares
    Public MyVLD As Boolean
    Public MyHard As String
    Public MyRegStr As String
    Public AppPath As String

    ''' <summary>
    ''' The MAC addresses of the machine's network adapters, one after another; adapters without
    ''' one are left out.
    ''' </summary>
    Public Function EnumNetworkAdapters() As String
        Dim Macs As String = ""
        For Each Adapter As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Macs = Macs & Adapter.GetPhysicalAddress().ToString()
        Next
        Return Macs
    End Function

    ''' <summary>
    ''' Downloads url to sFile. True on success, False on any failure.
    ''' </summary>
    Public Function mDownloadFile(ByVal url As String, ByVal sFile As String) As Boolean
        Try
            Using Client As New System.Net.WebClient()
                Client.DownloadFile(url, sFile)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
