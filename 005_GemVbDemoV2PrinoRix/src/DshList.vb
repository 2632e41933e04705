'
'   スレッド間のデータ受け渡しのためのキューを表すクラス
'       最大登録可能個数を size で指定する
'       put() で登録する - 登録可能数以上で登録(put)できないときは -1 を返す
'       キューずれは起こしていない
'       　get()でデータが取り出せた場合、get()で取り出したポインタデータの中には
'       　何も残っていないので、このスロットは再利用される。
'
Imports System.Runtime.InteropServices

''' <summary>
''' A ring buffer of size slots. pptr and gptr wrap to 0 on reaching size, and count keeps them from
''' overtaking each other. For example, with size 3, three puts fill slots 0 to 2. After one get,
''' the next put wraps pptr to slot 0.
''' </summary>
Public Class DshList
    Private size As Integer             ' キュー　最大サイズ(登録個数)を格納する変数
    Private count As Integer = 0        ' キュー内に登録されている個数を格納する変数
    Private list() As IntPtr            ' データ領域本体
    Private pptr As Integer = 0         ' 登録ポインタ
    Private gptr As Integer = 0         ' 取り出しポインタ

    '' 排他処理用のオブジェクト
    Private syncObject As New Object()
    '
    ' コンストラクタ - キューに登録可能なアイテム数を設定する
    '
    Public Sub New(ByVal size As Integer)
        Me.size = size
        ReDim Preserve list(size - 1)
    End Sub
    '
    ' デストラクタ - クラスが削除されるとき実行
    '
    Protected Overrides Sub Finalize()
        clear()                             ' 登録されているデータをクリアする
        MyBase.Finalize()
    End Sub
    '
    ' オブジェクトをキューに登録する
    '
    Public Function put(ByVal ptr As IntPtr) As Integer
        Dim ans As Integer = 0              ' 0=success, -1=登録ができなかった
        '
        ' Lock statement - 処理中に他のスレッドに制御を渡さないようにする
        '
        SyncLock syncObject
            If count < size Then    ' データの登録が可能
                If pptr >= size Then ' ポインタを次に登録する位置に再設定
                    pptr = 0
                End If
                list(pptr) = ptr    ' データ(ptr)の登録
                pptr += 1           ' ポインタを 1 加算
                count += 1          ' count[データの数]を 1 加算
            Else        ' データの登録が不可能
                ans = -1
            End If
        End SyncLock

        Return ans
    End Function
    '
    ' キューに登録されているオブジェクトを取得する
    '
    Public Function [get]() As IntPtr
        ' Returns IntPtr.Zero when the queue is empty. A stored IntPtr.Zero cannot be told apart
        ' from an empty queue.
        Dim ans As IntPtr = IntPtr.Zero
        '
        ' Lock statement - 処理中に他のスレッドに制御を渡さないようにする
        '
        SyncLock syncObject
            If count > 0 Then   ' データが登録されている
                If gptr >= size Then    ' gptrを次に取得する位置に設定
                    gptr = 0
                End If
                ans = list(gptr)        ' データを取得
                gptr += 1               ' データ位置を 1 進める
                count -= 1              ' データ数を 1 つ減らす
            End If

        End SyncLock

        Return ans
    End Function
    '
    ' キュー内に登録されている全てのデータをクリアする
    '
    Public Sub clear()
        ' Remaining entries are released with Marshal.FreeCoTaskMem, so anything put into this
        ' queue must be CoTaskMem memory that the queue now owns.
        While count > 0
            Dim ptr As IntPtr = [get]()
            If ptr <> IntPtr.Zero Then
                Marshal.FreeCoTaskMem(ptr) ' データ領域を開放する
            End If
        End While
    End Sub
    '
    ' キュー内に登録されている count 数を返す
    '
    Public Function examine() As Integer
        Return count
    End Function
End Class
