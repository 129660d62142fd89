' Holds two helpers: a wait that keeps processing window events while it sleeps, and a URL
' decoder.
Imports System.Net

Module basCommNet4
    'Sleep with DoEvents
    Public Sub pSleepDoEvents(ByVal mSec As Long)
        ' Sleeps in 10 ms steps, so mSec=25 runs i=0,10,20 (about 30 ms); zero or negative waits
        ' not at all.
        For i As Long = 0 To mSec - 1 Step 10
            '処理の一時停止 : 10ミリ秒待機する
            System.Threading.Thread.Sleep(10)
            'イベントを処理する
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub
    'URLデコードする
    Public Function pURLDecode(ByVal strIn As String) As String
        ' Starts as the input, so a decode that throws returns the string unchanged.
        Dim sOut As String = strIn

        Try
            'デコードに失敗するものがあればUrlDecodeの代わりにHttpUtility.UrlDecodeにする
            sOut = WebUtility.UrlDecode(strIn)
        Catch ex As Exception
        End Try

        Return sOut
    End Function
End Module
