'Stand-in for StrConv's Chinese conversions, which throw PlatformNotSupportedException under Mono: vbSimplifiedChinese
'and vbTraditionalChinese go to OpenCC (libopencc1.1, configs t2s.json and s2t.json); every other conversion goes on to
'Microsoft.VisualBasic's StrConv. GM.vb's calls find this one first. Compiled in off Windows only.
Imports System.Runtime.InteropServices

Public Module StrConvStandIn

    Private ReadOnly Converters As New Dictionary(Of String, IntPtr)

    <DllImport("libopencc.so.1.1")>
    Private Function opencc_open(ByVal configFileName As String) As IntPtr
    End Function

    <DllImport("libopencc.so.1.1")>
    Private Function opencc_convert_utf8(ByVal opencc As IntPtr, ByVal input As String, ByVal length As UIntPtr) As IntPtr
    End Function

    <DllImport("libopencc.so.1.1")>
    Private Sub opencc_convert_utf8_free(ByVal str As IntPtr)
    End Sub

    Public Function StrConv(ByVal str As String, ByVal Conversion As VbStrConv, Optional ByVal LocaleID As Integer = 0) As String
        Select Case Conversion
            Case VbStrConv.SimplifiedChinese
                Return OpenCC(str, "t2s.json")
            Case VbStrConv.TraditionalChinese
                Return OpenCC(str, "s2t.json")
            Case Else
                Return Strings.StrConv(str, Conversion, LocaleID)
        End Select
    End Function

    'Mono marshals ANSI strings as UTF-8, the encoding OpenCC takes and gives.
    Private Function OpenCC(ByVal str As String, ByVal Config As String) As String
        Dim Converter As IntPtr
        If Not Converters.TryGetValue(Config, Converter) Then
            Converter = opencc_open(Config)
            If Converter = New IntPtr(-1) Then Throw New InvalidOperationException("OpenCC can't open " & Config)
            Converters(Config) = Converter
        End If
        Dim Result As IntPtr = opencc_convert_utf8(Converter, str, New UIntPtr(CULng(Text.Encoding.UTF8.GetByteCount(str))))
        Try
            Return Marshal.PtrToStringAnsi(Result)
        Finally
            opencc_convert_utf8_free(Result)
        End Try
    End Function
End Module
