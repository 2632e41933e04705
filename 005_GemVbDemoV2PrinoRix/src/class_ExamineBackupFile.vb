''' <summary>
''' Runs one backup-file check against a fixed folder and writes the outcome to the main form's log.
''' ExamineBackupFile picks the DshEquipment check by x. A value of 0 checks all backups and logs
''' only the result, plus the failing file name when the result is negative. Values 1 to 11 each
''' check one kind, and then disp_check_result logs the result and the record details that
''' DshEquipment exposes after the call.
''' </summary>
Friend Class class_ExamineBackupFile
    Public Shared Sub ExamineBackupFile(ByVal fm As formMain, ByVal x As Integer, ByVal bkup_file_name As String)
        Dim bkup_session As String = "                                  "
        Dim path As String = "\dshgemlib\backup0"
        Dim ei As Integer = 0
        ' A value of x outside 0 to 11 matches no case, so ei stays 0 and disp_check_result still
        ' runs for it.
        Select Case x
            Case 0
                ei = ObdeLia.DshEquipment.check_backup_all(path, bkup_session)
                fm.OutLog(" Backup File Check Result = " + ei.ToString)
                If ei < 0 Then
                    fm.OutLog("   error backup file = " + bkup_session)   ' bkup_session = FileName
                End If
            Case 1
                ei = ObdeLia.DshEquipment.check_backup_EC(path)
            Case 2
                ei = ObdeLia.DshEquipment.check_backup_SV(path)
            Case 3
                ei = ObdeLia.DshEquipment.check_backup_DV(path)
            Case 4
                ei = ObdeLia.DshEquipment.check_backup_RP(path)
            Case 5
                ei = ObdeLia.DshEquipment.check_backup_CE(path)
            Case 6
                ei = ObdeLia.DshEquipment.check_backup_PP(path)
            Case 7
                ei = ObdeLia.DshEquipment.check_backup_RCP(path)
            Case 8
                ei = ObdeLia.DshEquipment.check_backup_CAR(path)
            Case 9
                ei = ObdeLia.DshEquipment.check_backup_SUBST(path)
            Case 10
                ei = ObdeLia.DshEquipment.check_backup_PRJ(path)
            Case 11
                ei = ObdeLia.DshEquipment.check_backup_CJ(path)
        End Select
        If x <> 0 Then      ' ALL 以外の場合
            disp_check_result(fm, x, ei, bkup_file_name)
        End If

    End Sub

    Private Shared Sub disp_check_result(ByVal fm As formMain, ByVal x As Integer, ByVal ei As Integer, ByVal bkup_file_name As String)
        fm.OutLog("")
        fm.OutLog("  check_backup_" + bkup_file_name + "  : result = " + ei.ToString)
        ' There are three outcomes: 0 with no records logs No backup file, a non-negative result
        ' with records logs the details, and anything else, such as a negative result, logs only
        ' the result line.
        If ei = 0 AndAlso ObdeLia.DshEquipment.rec_count = 0 Then
            fm.OutLog("    No backup file")
        ElseIf ei >= 0 AndAlso ObdeLia.DshEquipment.rec_count > 0 Then
            fm.OutLog("    Valid FileName : " + ObdeLia.DshEquipment.file_name)
            fm.OutLog("    Time Stamp     : " + ObdeLia.DshEquipment.time_stamp)
            fm.OutLog("    # of Records   : " + ObdeLia.DshEquipment.rec_count.ToString)
            fm.OutLog("    Generation     : " + ObdeLia.DshEquipment.generation.ToString)
        End If
    End Sub
End Class
