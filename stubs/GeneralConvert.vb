' Stand-in for the Velvero.MTMSTools library, which can't be had here: only what DialogMessage calls.
Public Class GeneralConvert

    ''' <summary>
    ''' Decodes the bytes of a dialog document as UTF-8, the encoding the documents declare.
    ''' </summary>
    Public Shared Function Bytes2String(ByVal bData As Byte()) As String
        Return System.Text.Encoding.UTF8.GetString(bData)
    End Function
End Class
