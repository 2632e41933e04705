' Dequeues process jobs. Each id in the decoded DshPrjIdList is deleted through a fresh DshPrj;
' when the list is empty, every id returned by get_id_list is deleted instead. Successful ids and
' failures are collected in parallel arrays. These are then put into a DshS16MultiPrjRsp, which is
' displayed and sent back.
Imports ObdeLia

Class s16f17_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s16f17(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S16F17 : PRJob Dequeue")
        Dim lst As New DshPrjIdList()
        Dim ack, i, ret, err_count As Integer

        ack = 0
        err_count = 0

        'error info
        Dim err_code_list(255) As Integer
        Dim err_text_list(255) As String

        'id list
        Dim id_cnt As Integer
        Dim ok_id_list(255) As String

        Dim s16f18_ack As DshS16MultiPrjRsp
        ret = lst.decode(smsg)
        If ret = 0 Then
            disp_prj_info.disp_DshPrjIdList(lst)
            If lst.count > 256 Then
                ReDim err_code_list(lst.count - 1)
                ReDim err_text_list(lst.count - 1)
                ReDim ok_id_list(lst.count - 1)
            End If
            If lst.count > 0 Then
                For i = 0 To (lst.count - 1)
                    Dim prj As New DshPrj(eqid)
                    ret = prj.delete(lst.list(i))
                    prj.Dispose()
                    If ret < 0 Then
                        ' A failed delete records the id's position in the list as the error code
                        ' and the id itself as the error text.
                        err_code_list(err_count) = i
                        err_text_list(err_count) = lst.list(i)
                        err_count = err_count + 1
                    Else
                        ' Interlocked.Increment returns the new value, so subtracting 1 stores at
                        ' the old index. For example, with id_cnt at 0 the id goes to slot 0 and
                        ' id_cnt becomes 1.
                        ok_id_list(System.Threading.Interlocked.Increment(id_cnt) - 1) = lst.list(i)
                    End If
                Next i
                If err_count = 0 Then
                    ' The ack is read from formAckSet.get_ack_data(24) only when every delete
                    ' succeeded. If that ack is 0, one error is added: code 5, "TestError".
                    ack = formAckSet.get_ack_data(24)
                    If ack = 0 Then
                        err_count = 1
                        err_code_list(0) = 5
                        err_text_list(0) = "TestError"
                    End If
                End If
                s16f18_ack = New DshS16MultiPrjRsp(ack)
                OutLog("**** err_count=" & err_count.ToString())
                If err_count > 0 Then
                    For i = 0 To err_count - 1
                        s16f18_ack.add_error(err_code_list(i), err_text_list(i))
                    Next
                End If

                For i = 0 To id_cnt - 1
                    s16f18_ack.prjid = s16f18_ack.prjid & ok_id_list(i)
                Next i
            Else
                OutLog(" delete all prj")
                Dim del_prj As New DshPrj(eqid)
                Dim num As Integer
                Dim id_list(255) As String
                Dim name_list(255) As String
                ' At most 256 ids are fetched, which matches the size of the local arrays. Each
                ' failed delete gets error code 1, and ack becomes 1 only if none failed.
                num = del_prj.get_id_list(id_list, name_list, 256)
                For i = 0 To (num - 1)
                    ret = del_prj.delete(id_list(i))
                    If ret < 0 Then
                        err_code_list(err_count) = 1            'temp code
                        err_text_list(System.Threading.Interlocked.Increment(err_count) - 1) = id_list(i)
                    Else
                        ok_id_list(System.Threading.Interlocked.Increment(id_cnt) - 1) = id_list(i)
                    End If
                Next i
                del_prj.Dispose()
                If err_count = 0 Then
                    ack = 1
                End If
            End If

            s16f18_ack = New DshS16MultiPrjRsp(ack)
            For i = 0 To id_cnt - 1
                s16f18_ack.prjid = s16f18_ack.prjid & ok_id_list(i)
            Next i
            For j As Integer = 0 To (err_count - 1)
                s16f18_ack.add_error(err_code_list(j), err_text_list(j))
            Next j
        Else
            OutLog(" !! S16F17 decode error")
            ' A decode failure replies with ack 0 and one error, code 5.
            ack = 0
            err_count = 1

            s16f18_ack = New DshS16MultiPrjRsp(ack)
            s16f18_ack.add_error(5, "decode error")
        End If

        disp_prj_info.disp_DshS16MultiPrjRsp(18, s16f18_ack)

        Dim s16f18 As New PrilavelS16F18Response(eqid)
        s16f18.response(trid, s16f18_ack)
    End Sub

End Class
