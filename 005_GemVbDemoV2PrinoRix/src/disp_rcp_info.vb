' Dumps recipe-management structures from ObdeLia to DshLog: recipes with attributes, name
' actions, renames, stream 15 acknowledgements and the S15F18 section response.
' disp_DshRcpS15F18Rsp prints the attribute name/value pairs of its main section and of each
' listed section through disp_attr_list. disp_DshRecipe prints its own attribute list inline in
' the same style. Every line passes through OutLog, which adds the line feed.
Imports ObdeLia

Friend Class disp_rcp_info

Private Shared Sub OutLog(ByVal str As String)
  DshLog.log(str & vbLf)

End Sub

Public Shared Sub disp_DshRecipe(ByRef info As ObdeLia.DshRecipe)
  OutLog("----- Class DshRecipe - recipe_info() -----")
  OutLog(" id = " & info.rcpid)
  OutLog(" name = " & info.name)
  OutLog(" rcpbody = " & info.rcpbody)
  OutLog(" state = " & info.state.ToString())
  OutLog(" attr_count= " & info.attr_count.ToString())

  For i As Integer = 0   To info.attr_count - 1
    OutLog(" " & i.ToString() & ". attr name = " & info.attr_list(i).name)
    ' Attribute values are raw data read by their format code and size via
    ' DshLib.DshPtrToFmtDataString.
    Dim str As String = ObdeLia.DshLib.DshPtrToFmtDataString(info.attr_list(i).value, info.attr_list(i).format, info.attr_list(i).size)
    OutLog(" attr value = " & str)
  Next
  OutLog("")


End Sub

Public Shared Sub disp_DshRecipeNameAction(ByRef info As ObdeLia.DshRecipeNameAction)
  OutLog("----- Class DshRecipenameAction -----")
  OutLog(" id = " & info.rcpid)
  OutLog(" cmd = " & info.cmd.ToString())
  OutLog("")
End Sub

Public Shared Sub disp_DshRecipeRename(ByRef info As ObdeLia.PrilavelRecipeRename)
  OutLog("----- Class DshRecipenameAction -----")
  OutLog(" id = " & info.rcpid)
  OutLog(" new id = " & info.new_rcpid)
  OutLog("")
End Sub


Public Shared Sub disp_DshS15Rsp(ByVal func As Integer, ByRef info As ObdeLia.RecipeResponse)
  OutLog("----- Class DshS15Rsp - S15F" & func.ToString() & " -----")
  Dim count As Integer
  ' Extra fields depend on the function number: 8 adds rmspace, 10 adds rcpstate and rcpver, and
  ' any other func goes straight to rmack and the error list.
  If func = 8 Then
    OutLog(" rmspace = " & info.rmspace.ToString())
  End If
  If func = 10 Then
    OutLog(" rcpstate = " & info.rcpstate.ToString())
    OutLog(" rcpver = " & info.rcpver)
  End If

  OutLog(" rmack = " & info.rmack.ToString())

  OutLog(" err_count = " & info.count.ToString())
  count = info.count
  If (count > 0) Then
    For i As Integer = 0   To count - 1
      OutLog(" " & i.ToString() & ". errcode = " & info.list(i).errcode.ToString)
      OutLog(" errtext = " & info.list(i).errtext)
    Next
  End If

  OutLog("")
End Sub

Public Shared Sub disp_DshRecipeRetrieve(ByRef info As ObdeLia.DshRecipeRetrieve)
  OutLog("----- DshRcpRetrieve Class Information -----")
  OutLog(" id = " & info.rcpid)
  OutLog(" seccode = " & info.seccode.ToString())
  OutLog("")

End Sub

Public Shared Sub disp_DshRcpS15F18Rsp(ByRef info As ObdeLia.RecipeSectionResponse)
  OutLog("----- Class DshRcpS15F18Rsp -----")

  ' The main section object may be Nothing; it is tested first so a missing section prints
  ' "(none)" instead of reading its fields.
  If info.m_secnm IsNot Nothing Then
    OutLog(" RCPSECNM = " & info.m_secnm.secnm)
    disp_attr_list(info.m_secnm.attr_count, info.m_secnm.attr_list)
  Else
    OutLog(" RCPSECNM = (none)")
  End If

  OutLog(" rcpbody = " & info.rcpbody)
  OutLog(" secnm count= " & info.s_count.ToString())
  If (info.s_count > 0) Then
    For i As Integer = 0   To info.s_count - 1
      OutLog(" " & i.ToString() & ". secnm = " & info.secnm_list(i).secnm)
      disp_attr_list(info.secnm_list(i).attr_count, info.secnm_list(i).attr_list)
    Next
  End If

  OutLog(" rmack = " & info.rmack.ToString())
  OutLog(" err_count = " & info.err_count.ToString())

  If info.err_count > 0 Then
    For i As Integer = 0   To info.err_count - 1
      OutLog(" " & i.ToString() & ". errcode = " & info.err_list(i).errcode.ToString)
      OutLog(" errtext = " & info.err_list(i).errtext)
    Next
  End If
  OutLog("")

End Sub

''' <summary>
''' Prints the count line even when empty, then returns at once for 0; a negative count also prints
''' no entries because the loop range is empty.
''' </summary>
Public Shared Sub disp_attr_list(ByVal count As Integer, ByVal list As ObdeLia.DshObjPara())
  OutLog(" attr count = " & count.ToString())
  If count = 0 Then Return

  For i As Integer = 0   To count - 1
    OutLog(" " & i.ToString() & ". attr name = " & list(i).name)
    Dim str As String = ObdeLia.DshLib.DshPtrToFmtDataString(list(i).value, list(i).format, list(i).size)
    OutLog(" attr value = " & str)
  Next

End Sub

End Class
