' Stand-in for Microsoft.VisualBasic.Strings.StrConv where Windows is missing: Mono's Visual Basic
' run-time throws PlatformNotSupportedException for VbStrConv.SimplifiedChinese. This module lies in
' the global namespace, so Form7's StrConv call finds it before the Microsoft.VisualBasic import; it
' turns Traditional into Simplified Chinese with ICU's "Hant-Hans" transliterator and hands every
' other conversion on to the run-time.
Imports System.Runtime.InteropServices

Public Module StrConvStandIn
    <DllImport("libicui18n.so.72", CharSet:=CharSet.Unicode)>
    Private Function utrans_openU_72(ByVal id As String, ByVal idLength As Integer, ByVal direction As Integer, ByVal rules As IntPtr, ByVal rulesLength As Integer, ByVal parseError As IntPtr, ByRef status As Integer) As IntPtr
    End Function

    <DllImport("libicui18n.so.72", CharSet:=CharSet.Unicode)>
    Private Sub utrans_transUChars_72(ByVal transliterator As IntPtr, <[In], Out> ByVal text As Char(), ByRef textLength As Integer, ByVal textCapacity As Integer, ByVal start As Integer, ByRef limit As Integer, ByRef status As Integer)
    End Sub

    <DllImport("libicui18n.so.72")>
    Private Sub utrans_close_72(ByVal transliterator As IntPtr)
    End Sub

    Public Function StrConv(ByVal str As String, ByVal conversion As VbStrConv, Optional ByVal localeID As Integer = 0) As String
        If conversion <> VbStrConv.SimplifiedChinese Then
            Return Microsoft.VisualBasic.Strings.StrConv(str, conversion, localeID)
        End If
        Dim status As Integer = 0
        Dim transliterator As IntPtr = utrans_openU_72("Hant-Hans", -1, 0, IntPtr.Zero, 0, IntPtr.Zero, status)
        If status > 0 Then Throw New InvalidOperationException("ICU utrans_openU failed: " & status)
        Try
            Dim text(str.Length * 2) As Char
            str.CopyTo(0, text, 0, str.Length)
            Dim length As Integer = str.Length
            Dim limit As Integer = str.Length
            utrans_transUChars_72(transliterator, text, length, text.Length, 0, limit, status)
            If status > 0 Then Throw New InvalidOperationException("ICU utrans_transUChars failed: " & status)
            Return New String(text, 0, length)
        Finally
            utrans_close_72(transliterator)
        End Try
    End Function
End Module
