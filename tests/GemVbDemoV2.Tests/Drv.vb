Imports System.Collections.Generic
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Drives the program's own forms: reaches their private controls and handlers by reflection,
''' pumps messages, and answers the dialogs and message boxes a click opens.
''' </summary>
Module Drv
    Const ANY As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly

    ''' <summary>A field or property (a WithEvents control is one) of owner, private ones too.</summary>
    Function [Get](Of T)(owner As Object, name As String) As T
        Dim tp As Type = owner.GetType()
        While tp IsNot Nothing
            Dim p As PropertyInfo = tp.GetProperty(name, ANY)
            If p IsNot Nothing Then Return CType(p.GetValue(owner, Nothing), T)
            Dim f As FieldInfo = tp.GetField(name, ANY)
            If f IsNot Nothing Then Return CType(f.GetValue(owner), T)
            tp = tp.BaseType
        End While
        Throw New MissingMemberException(name)
    End Function

    Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return [Get](Of T)(f, name)
    End Function

    Sub Click(f As Form, button As String)
        [Get](Of Button)(f, button).PerformClick()
    End Sub

    ''' <summary>The open window of that type name, Nothing when none.</summary>
    Function Win(name As String) As Form
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = name Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Pumps messages until done() holds or the time runs out; returns done().</summary>
    Function PumpUntil(done As Func(Of Boolean), ms As Integer) As Boolean
        Dim t As DateTime = DateTime.Now.AddMilliseconds(ms)
        While Not done() AndAlso DateTime.Now < t
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    Sub Pump(ms As Integer)
        PumpUntil(Function() False, ms)
    End Sub

    ''' <summary>
    ''' Runs action while answering what it opens: a message box is closed and its text returned; a
    ''' formDLG gets text typed and OK (Cancel when text is Nothing); a formDlgOkcancel gets OK when
    ''' confirm is True, else Cancel; another modal window goes to other.
    ''' </summary>
    Function Answer(action As Action, Optional text As String = "", Optional confirm As Boolean = True, Optional other As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer()
        t.Interval = 100
        AddHandler t.Tick, Sub()
                               For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                                   Select Case f.GetType().Name
                                       Case "MessageBoxForm"
                                           texts.Add([Get](Of String)(f, "msgbox_text"))
                                           f.Close()
                                       Case "formDLG"
                                           If text Is Nothing Then
                                               Click(f, "btnCancel")
                                           Else
                                               Ctl(Of TextBox)(f, "txtMsg").Text = text
                                               Click(f, "btnOk")
                                           End If
                                       Case "formDlgOkcancel"
                                           Click(f, If(confirm, "btnOk", "btnCancel"))
                                       Case Else
                                           If other IsNot Nothing AndAlso f.Modal Then other(f)
                                   End Select
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return texts
    End Function
End Module
