' Hosts an AxWebBrowser as its OLE client site, so that the browser asks this object which content
' it may download and run. The constructor registers the instance through
' IOleObject.SetClientSite. After that, the browser reads ambient properties through IDispatch,
' which the AutoDispatch class interface exposes, and the DispId attribute routes the
' download-control query to DispidAmbientDlcontrol. The DLCTL bit mask returned there governs what
' the browser's pages fetch. OnAmbientPropertyChanged asks the browser to read that mask again.
Imports System.Runtime.InteropServices

''' <summary>
''' Bit flags meant to be combined with Or; OFFLINE is an alias holding the same bit as
''' OFFLINEIFNOTCONNECTED, so the two cannot be told apart within a mask.
''' </summary>
Public Enum DLCTL As Integer
    DLIMAGES = &H10 '画像をダウンロードする
    VIDEOS = &H20 'ビデオをダウンロードする
    BGSOUNDS = &H40 'BGサウンドをダウンロードする
    NO_SCRIPTS = &H80 'スクリプトを実行しない
    NO_JAVA = &H100 'Javaアプレットを実行しない
    NO_RUNACTIVEXCTLS = &H200 'ActiveXコントロールを実行しない
    NO_DLACTIVEXCTLS = &H400 'ActiveXコントロールをダウンロードしない
    DOWNLOADONLY = &H800 'オフライン時のみダウンロード
    NO_FRAMEDOWNLOAD = &H1000 'フレームダウンロードを許可しない
    SILENT = &H40000000 '認証ダイアログを表示しない
    OFFLINEIFNOTCONNECTED = &H80000000 '未接続ならオフライン
    OFFLINE = OFFLINEIFNOTCONNECTED
    PRAGMA_NO_CACHE = &H4000 'リロードのたびにダウンロード
    FORCEOFFLINE = &H10000000 'オフラインで動作する→ダウンロードしない
    NO_BEHAVIORS = &H8000 '動的作用を無視
    NO_METACHARSET = &H10000 'METAのcharsetタグ無効
    URL_ENCODING_ENABLE_UTF8 = &H40000 'URLのUTF-8を有効
    URL_ENCODING_DISABLE_UTF8 = &H20000 'URLのUTF-8を無効
    RESYNCHRONIZE = &H2000 'ASyncドキュメントを同期（ダウンロード完了まで待機）
    NO_CLIENTPULL = &H20000000 'クライアントプルを無効
End Enum

    <ClassInterface(ClassInterfaceType.AutoDispatch)> Public Class BrowserWrapper
        Inherits System.Windows.Forms.Control
        Implements IOleClientSite

        Public AxWebBrowser As AxSHDocVw.AxWebBrowser

        Public Sub New(ByVal WebBrowser As AxSHDocVw.AxWebBrowser)
            AxWebBrowser = WebBrowser
            ' Once this call returns, this object is the browser's client site, and the ambient
            ' flags below apply to what it downloads from then on.
            CType(AxWebBrowser.GetOcx(), IOleObject).SetClientSite(Me)
        End Sub

        Private Sub GetContainer(ByRef ppContainer As Object) Implements IOleClientSite.GetContainer
            ppContainer = Me
        End Sub

        Private Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, ByRef ppmk As Object) Implements IOleClientSite.GetMoniker
        End Sub

        Private Sub OnShowWindow(ByVal fShow As Boolean) Implements IOleClientSite.OnShowWindow
        End Sub

        Private Sub RequestNewObjectLayout() Implements IOleClientSite.RequestNewObjectLayout
        End Sub

        Private Sub SaveObject() Implements IOleClientSite.SaveObject
        End Sub

        Private Sub ShowObject() Implements IOleClientSite.ShowObject
        End Sub

        ' This handles the DISPID_AMBIENT_DLCONTROL dispid (aka -5512)
        Const DISPID_AMBIENT_DLCONTROL As Integer = -5512

        <DispId(DISPID_AMBIENT_DLCONTROL)> Public Function DispidAmbientDlcontrol() As Integer
            ' Images, videos and background sounds are not fetched because their download bits are
            ' absent, while scripts still run because NO_SCRIPTS is not set.
            Return DLCTL.SILENT Or DLCTL.NO_FRAMEDOWNLOAD Or DLCTL.DOWNLOADONLY Or DLCTL.NO_DLACTIVEXCTLS Or DLCTL.NO_RUNACTIVEXCTLS
        End Function

        Private Sub OnAmbientPropertyChanged()
            ' Makes the browser query the ambient DLCONTROL value again, so that a changed mask
            ' takes effect.
            CType(AxWebBrowser.Application, IOleControl).OnAmbientPropertyChange(DISPID_AMBIENT_DLCONTROL)
        End Sub
    End Class
