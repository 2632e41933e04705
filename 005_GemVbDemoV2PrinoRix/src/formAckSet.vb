' Keeps one acknowledge choice per message in a shared integer array, lets the user edit it
' through one combo box per message, and stores it in ack_list.txt as one number per line. On
' load, the array is read from the file (or filled with defaults) and then pushed into the combo
' boxes. The Set button copies the combo boxes back into the array, and closing the form writes
' the array to the file. Because get_ack_data is Shared, other code can read a choice without a
' form instance, so the array, not the combo boxes, holds the value in effect.
Option Explicit On
Imports ObdeLia
Public Class formAckSet
    ''' <summary>
    ''' Each constant is a slot in ack_list, not a list position. ACK_S14F21 (28) is the highest
    ''' slot, and the save and restore loops use it as their upper bound, so a constant above 28
    ''' would not be saved or restored.
    ''' </summary>
    Public Const ACK_S1F15 As Integer = 0
    Public Const ACK_S1F17 As Integer = 1
    Public Const ACK_S2F23 As Integer = 2
    Public Const ACK_S2F41 As Integer = 3
    Public Const ACK_S2F43 As Integer = 4
    Public Const ACK_S2F45 As Integer = 5
    Public Const ACK_S2F49 As Integer = 6
    Public Const ACK_S3F17 As Integer = 7
    Public Const ACK_S3F23 As Integer = 8
    Public Const ACK_S3F25 As Integer = 9
    Public Const ACK_S3F27 As Integer = 10
    Public Const ACK_S7F1 As Integer = 11
    Public Const ACK_S7F3 As Integer = 12
    Public Const ACK_S7F23 As Integer = 13
    Public Const ACK_S10F3 As Integer = 14
    Public Const ACK_S10F5 As Integer = 15
    Public Const ACK_S14F9 As Integer = 16
    Public Const ACK_S14F11 As Integer = 17
    Public Const ACK_S15F3 As Integer = 18
    Public Const ACK_S15F5 As Integer = 19
    Public Const ACK_S15F13 As Integer = 20
    Public Const ACK_S16F5 As Integer = 21
    Public Const ACK_S16F11 As Integer = 22
    Public Const ACK_S16F15 As Integer = 23
    Public Const ACK_S16F17 As Integer = 24
    Public Const ACK_S16F27 As Integer = 25
    Public Const ACK_S3F35 As Integer = 26
    Public Const ACK_S14F19 As Integer = 27
    Public Const ACK_S14F21 As Integer = 28

    ''' <summary>
    ''' The array has 32 slots (0 to 31), but only slots 0 to 28 are saved, restored or shown. It is
    ''' Shared, so it outlives each form instance.
    ''' </summary>
    Private Shared ack_list(31) As Integer

    Private Sub formAckSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        ' Puts the form's left edge at the right edge of formid.fm, at the top of the screen.
        Me.Left = formid.fm.Left + formid.fm.Width

        ' Must run before set_restore_data, which reads the array this call fills.
        restore_ack_list()
        set_restore_data()
    End Sub
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        set_default()
        ' set_default changes only the combo boxes, so calling the Set handler is what copies the
        ' defaults into the array.
        Call btnSet_Click(sender, e)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    Private Sub formAckSet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saves the array, not the combo boxes, so choices changed without pressing Set are lost.
        ' Quit also reaches this point through Close.
        save_ack_list()
        formid.fm.btnAck.Enabled = True

    End Sub

    ''' <summary>
    ''' Copies each combo box's SelectedIndex into its slot. A box with no selection stores -1,
    ''' which set_restore_data later accepts as "no selection".
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        '-------------------------------------------------------
        ack_list(ACK_S1F15) = cbS1F15.SelectedIndex  'ss1f15
        ack_list(ACK_S1F17) = cbS1F17.SelectedIndex  'S1F17
        ack_list(ACK_S2F23) = cbS2F23.SelectedIndex  'S2F23
        ack_list(ACK_S2F41) = cbS2F41.SelectedIndex  'S2F41 
        ack_list(ACK_S2F43) = cbS2F43.SelectedIndex  'S2F43
        ack_list(ACK_S2F45) = cbS2F45.SelectedIndex  'S2F45
        ack_list(ACK_S2F49) = cbS2F49.SelectedIndex  'S2F49
        ack_list(ACK_S3F17) = cbS3F17.SelectedIndex  'S3F17
        ack_list(ACK_S3F23) = cbS3F23.SelectedIndex  'S3F23 
        ack_list(ACK_S3F25) = cbS3F25.SelectedIndex  'S3F25
        ack_list(ACK_S3F27) = cbS3F27.SelectedIndex  'S3F27
        ack_list(ACK_S3F35) = cbS3F35.SelectedIndex  'S3F35
        ack_list(ACK_S7F1) = cbS7F1.SelectedIndex    'S7F1
        ack_list(ACK_S7F3) = cbS7F3.SelectedIndex    'S7F3
        ack_list(ACK_S7F23) = cbS7F23.SelectedIndex  'S7F23
        ack_list(ACK_S10F3) = cbS10F3.SelectedIndex  'S10F3
        ack_list(ACK_S10F5) = cbS10F5.SelectedIndex  'S10F5
        ack_list(ACK_S14F9) = cbS14F9.SelectedIndex  'S14F9
        ack_list(ACK_S14F11) = cbS14F11.SelectedIndex    'S14F11
        ack_list(ACK_S14F19) = cbS14F19.SelectedIndex    'S14F19
        ack_list(ACK_S14F21) = cbS14F21.SelectedIndex    'S14F21
        ack_list(ACK_S15F3) = cbS15F3.SelectedIndex      'S15F3
        ack_list(ACK_S15F5) = cbS15F5.SelectedIndex      'S15F5
        ack_list(ACK_S15F13) = cbS15F13.SelectedIndex    'S15F13
        ack_list(ACK_S16F5) = cbS16F5.SelectedIndex      'S16F5
        ack_list(ACK_S16F11) = cbS16F11.SelectedIndex    'S16F11
        ack_list(ACK_S16F15) = cbS16F15.SelectedIndex    'S16F15
        ack_list(ACK_S16F17) = cbS16F17.SelectedIndex    'S16F17
        ack_list(ACK_S16F27) = cbS16F27.SelectedIndex    'S16F27
        '-------------------------------------------------------
 
    End Sub
    ' *****************************************************
    Private Sub set_default()
        cbS1F15.SelectedIndex = 0
        cbS1F17.SelectedIndex = 0
        cbS2F23.SelectedIndex = 0
        cbS2F41.SelectedIndex = 0
        cbS2F43.SelectedIndex = 0
        cbS2F45.SelectedIndex = 0
        cbS2F49.SelectedIndex = 0
        cbS3F17.SelectedIndex = 0
        cbS3F23.SelectedIndex = 0
        cbS3F25.SelectedIndex = 0
        cbS3F27.SelectedIndex = 0
        cbS3F35.SelectedIndex = 0
        cbS7F1.SelectedIndex = 0
        cbS7F3.SelectedIndex = 0
        cbS7F23.SelectedIndex = 0
        cbS10F3.SelectedIndex = 0
        cbS10F5.SelectedIndex = 0
        cbS14F9.SelectedIndex = 0
        cbS14F11.SelectedIndex = 0
        cbS14F19.SelectedIndex = 0
        cbS14F21.SelectedIndex = 0
        cbS15F3.SelectedIndex = 0
        cbS15F5.SelectedIndex = 0
        cbS15F13.SelectedIndex = 0
        ' The five S16 boxes default to item 1 and all others to item 0, which matches the no-file
        ' defaults in restore_ack_list.
        cbS16F5.SelectedIndex = 1
        cbS16F11.SelectedIndex = 1
        cbS16F15.SelectedIndex = 1
        cbS16F17.SelectedIndex = 1
        cbS16F27.SelectedIndex = 1

    End Sub
    '   シェア関数-----------------------------------------------
    Public Shared Function get_ack_data(ByVal index As Integer) As Integer
        ' index must be 0 to 31, or an IndexOutOfRangeException is thrown. Slots 29 to 31 are
        ' never written, so they stay 0.
        Return ack_list(index)
    End Function
    Private Sub save_ack_list()
        Using sw As IO.StreamWriter = IO.File.CreateText("ack_list.txt")
            Dim i As Integer
            For i = 0 To ACK_S14F21
                sw.WriteLine(ack_list(i).ToString)
            Next
            sw.Close()
        End Using

    End Sub

    Public Shared Sub restore_ack_list()
        If IO.File.Exists("ack_list.txt") = False Then
            Dim i As Integer
            For i = 0 To ACK_S14F21
                ack_list(i) = 0
            Next
            ' These match set_default, so a first run with no file shows the same choices as the
            ' Default button.
            ack_list(ACK_S16F5) = 1
            ack_list(ACK_S16F11) = 1
            ack_list(ACK_S16F15) = 1
            ack_list(ACK_S16F17) = 1
            ack_list(ACK_S16F27) = 1
        Else

            Using sr As IO.StreamReader = New IO.StreamReader("ack_list.txt")
                Dim i As Integer
                For i = 0 To ACK_S14F21
                    ' ReadLine returns Nothing past the end of a short file, and Convert.ToInt32
                    ' turns Nothing into 0, so missing lines become 0. Text that is not a number
                    ' throws FormatException.
                    Dim data As String = sr.ReadLine
                    ack_list(i) = Convert.ToInt32(data)
                Next
                sr.Close()
            End Using

        End If


    End Sub
    ' ******************************************************
    Private Sub set_restore_data()
        ' Each value must be -1 or less than the box's item count, or setting SelectedIndex throws
        ' ArgumentOutOfRangeException during Load, so an edited file with too large a number stops
        ' the form from opening.
        cbS1F15.SelectedIndex = ack_list(ACK_S1F15)
        cbS1F17.SelectedIndex = ack_list(ACK_S1F17)
        cbS2F23.SelectedIndex = ack_list(ACK_S2F23)
        cbS2F41.SelectedIndex = ack_list(ACK_S2F41)
        cbS2F43.SelectedIndex = ack_list(ACK_S2F43)
        cbS2F45.SelectedIndex = ack_list(ACK_S2F45)
        cbS2F49.SelectedIndex = ack_list(ACK_S2F49)
        cbS3F17.SelectedIndex = ack_list(ACK_S3F17)
        cbS3F23.SelectedIndex = ack_list(ACK_S3F23)
        cbS3F25.SelectedIndex = ack_list(ACK_S3F25)
        cbS3F27.SelectedIndex = ack_list(ACK_S3F27)
        cbS3F35.SelectedIndex = ack_list(ACK_S3F35)
        cbS7F1.SelectedIndex = ack_list(ACK_S7F1)
        cbS7F3.SelectedIndex = ack_list(ACK_S7F3)
        cbS7F23.SelectedIndex = ack_list(ACK_S7F23)
        cbS10F3.SelectedIndex = ack_list(ACK_S10F3)
        cbS10F5.SelectedIndex = ack_list(ACK_S10F5)
        cbS14F9.SelectedIndex = ack_list(ACK_S14F9)
        cbS14F11.SelectedIndex = ack_list(ACK_S14F11)
        cbS14F19.SelectedIndex = ack_list(ACK_S14F19)
        cbS14F21.SelectedIndex = ack_list(ACK_S14F21)
        cbS15F3.SelectedIndex = ack_list(ACK_S15F3)
        cbS15F5.SelectedIndex = ack_list(ACK_S15F5)
        cbS15F13.SelectedIndex = ack_list(ACK_S15F13)
        cbS16F5.SelectedIndex = ack_list(ACK_S16F5)
        cbS16F11.SelectedIndex = ack_list(ACK_S16F11)
        cbS16F15.SelectedIndex = ack_list(ACK_S16F15)
        cbS16F17.SelectedIndex = ack_list(ACK_S16F17)
        cbS16F27.SelectedIndex = ack_list(ACK_S16F27)

    End Sub

End Class
