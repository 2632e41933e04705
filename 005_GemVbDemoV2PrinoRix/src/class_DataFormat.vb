' Logs the engine's current data formats for eight item kinds (VID, ECID, SVID, DVID, ALID, RPID,
' CEID, DATAID). When fmt_index is 2, it also sets all eight to format code 42 and logs them again
' so the two listings can be compared. setup_data_format is the entry point. show_data_format only
' reads the formats through get_data_format and writes them to formMain's log.
Imports ObdeLia

Class class_DataFormat

  ''' <summary>
  ''' Only fmt_index 2 changes anything; any other value just logs the current formats. The number
  ''' passed to set_data_format picks the item kind named in the comment above each call, and
  ''' show_data_format reads back with the same numbers.
  ''' </summary>
  Public Shared Sub setup_data_format(ByVal fm As formMain, _
                                      ByVal gem_class As DshEngine, _
                                      ByVal fmt_index As Integer)

    show_data_format(fm, gem_class)

    If fmt_index = 2 Then
      '----- ALID
      gem_class.set_data_format(0, 42)
      '----- RPID
      gem_class.set_data_format(8, 42)
      '----- CEID
      gem_class.set_data_format(9, 42)

      '----- VID
      gem_class.set_data_format(1, 42)
      '----- ECID
      gem_class.set_data_format(2, 42)
      '----- SVID
      gem_class.set_data_format(4, 42)
      '----- DVID
      gem_class.set_data_format(3, 42)
      '----- DATAID
      gem_class.set_data_format(10, 42)

      ' 設定後、出力
      fm.OutLog("** data format after setting")
      ' The second listing shows what the engine reports after the writes, so a kind that did not
      ' take format 42 is visible here.
      show_data_format(fm, gem_class)
    End If

  End Sub

  Private Shared Sub show_data_format(ByVal fm As formMain, _
                                      ByVal gem_class As DshEngine)

    Dim int_format As Integer
    Dim str_size As String

    fm.OutLog("")
    fm.OutLog("----- Data Format ------------------------" + vbLf)

    ' VID
    int_format = gem_class.get_data_format(1)
    ' The label comes only from this test: 44 prints U4 and every other code prints U2, including
    ' an unset or error value, so the number after the label is the real result. For example, 44
    ' logs "VID format    = U4 44" and 42 logs "U2 42".
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" VID format    = " + str_size + int_format.ToString)

    ' ECID
    int_format = gem_class.get_data_format(2)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" ECID format   = " + str_size + int_format.ToString)

    ' SVID
    int_format = gem_class.get_data_format(4)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" SVID format   = " + str_size + int_format.ToString)

    ' DVID
    int_format = gem_class.get_data_format(3)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" DVID format   = " + str_size + int_format.ToString)

    ' ALID
    int_format = gem_class.get_data_format(0)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" ALID format   = " + str_size + int_format.ToString)

    ' RPID
    int_format = gem_class.get_data_format(8)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" RPID format   = " + str_size + int_format.ToString)

    ' CEID
    int_format = gem_class.get_data_format(9)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" CEID format   = " + str_size + int_format.ToString)

    ' DATAID
    int_format = gem_class.get_data_format(10)
    If int_format = 44 Then
      str_size = "U4 "
    Else
      str_size = "U2 "
    End If
    fm.OutLog(" DATAID format = " + str_size + int_format.ToString)

  End Sub


End Class
