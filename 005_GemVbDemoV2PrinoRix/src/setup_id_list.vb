' Fills DshIdList objects with the alarm or event IDs and names defined for an equipment, and
' loads such a list into a ComboBox. Each setup function first resets the list to empty, so a
' count of zero or less returns 0 with an empty list.
Imports ObdeLia

Class setup_id_list

    Public Shared Function setup_al_list(ByVal eqid As Integer, ByVal id_list As DshIdList) As Integer
        Dim alids As Integer
        id_list.init_list(0, 0, 0)
        Dim al_class As DshAlarm

        al_class = New DshAlarm(eqid)
        Try
            alids = al_class.get_id_count()
            If (alids <= 0) Then
                Return 0
            End If

            ' Sizes the list for exactly alids entries before get_id_list fills the ID and name
            ' arrays. The stored count is returned.
            id_list.init_list(alids, 0, alids)
            al_class.get_id_list(id_list.id_list, id_list.name_list, alids)
            Return id_list.get_id_count
        Finally
            ' The Finally block releases the alarm object on the early return as well as on the
            ' normal path.
            al_class.Dispose()
        End Try

    End Function

    Public Shared Function setup_ce_list(ByVal eqid As Integer, ByVal id_list As DshIdList) As Integer
        Dim ceids As Integer
        id_list.init_list(0, 0, 0)
        Dim ce_class As DshCE

        ce_class = New DshCE(eqid)

        ceids = ce_class.get_id_count()
        If (ceids <= 0) Then
            Return 0
        End If

        id_list.init_list(ceids, 0, ceids)
        ce_class.get_id_list(id_list.id_list, id_list.name_list, ceids)

        Return id_list.get_id_count


    End Function

    ''' <summary>
    ''' Replaces the items with the list's names and selects the first one. An empty list leaves no
    ''' items and shows "(----)" as the text.
    ''' </summary>
    Public Shared Sub setup_cb_items(ByVal cb As ComboBox, ByVal list As DshIdList)
        Dim i As Integer
        cb.Items.Clear()
        If (list.get_id_count > 0) Then
            For i = 0 To list.get_id_count - 1
                cb.Items.Add(list.get_name(i))
            Next
            cb.SelectedIndex = 0
        Else
            cb.Text = "(----)"
        End If


    End Sub

End Class
