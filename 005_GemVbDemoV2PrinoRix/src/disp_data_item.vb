Imports System.Runtime.InteropServices

''' <summary>
''' Logs a data item: its format name, then its values sixteen to a line. U2, U4 and U8 are read
''' as signed (as I2, I4, I8) and BOOLEAN as bytes.
''' </summary>
Class disp_data_item
    Public Shared Sub disp_item_data(ByVal dptr As IntPtr, ByVal format As Integer, ByVal size As Integer)
        If size < 0 Then size = 0
        Dim arry As Array = Nothing
        Dim svalue As String = ""
        Dim svalue2 As String = "    "

        Select Case format
            Case 8, 41, 25, 9
                Dim a(size - 1) As Byte
                Marshal.Copy(dptr, a, 0, size)
                arry = a
                svalue = If(format = 8, "B", If(format = 41, "U1", If(format = 25, "I1", "BOOLEAN")))
            Case 42, 26
                Dim a(size - 1) As Short
                Marshal.Copy(dptr, a, 0, size)
                arry = a
                svalue = If(format = 42, "U2", "I2")
            Case 44, 28
                Dim a(size - 1) As Integer
                Marshal.Copy(dptr, a, 0, size)
                arry = a
                svalue = If(format = 44, "U4", "I4")
            Case 40, 24
                Dim a(size - 1) As Long
                Marshal.Copy(dptr, a, 0, size)
                arry = a
                svalue = If(format = 40, "U8", "I8")
            Case 36
                Dim a(size - 1) As Single
                Marshal.Copy(dptr, a, 0, size)
                arry = a
                svalue = "F4"
            Case 32
                Dim a(size - 1) As Double
                Marshal.Copy(dptr, a, 0, size)
                arry = a
                svalue = "F8"
                svalue2 = ""
        End Select

        If arry IsNot Nothing Then
            For i As Integer = 0 To size - 1
                svalue2 &= arry.GetValue(i).ToString & " "
                If (i + 1) Mod 16 = 0 Then svalue2 &= vbCrLf & "    "
            Next
        End If

        OutLog("    " + svalue.PadRight(10) + "value : ")
        OutLog(svalue2)
        OutLog("")
    End Sub

    Private Shared Sub OutLog(ByVal str As String)
        formid.fm.OutLog(str + vbLf)
    End Sub
End Class
