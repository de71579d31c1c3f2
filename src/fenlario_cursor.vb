''' <summary>
''' Declares user32 functions for loading, copying, setting and destroying cursors and icons. It
''' also holds the standard system bitmap (OBM_), icon (OIC_) and cursor (OCR_) resource numbers,
''' the LoadImage type and load-flag values, and two cursor handles. The two handlers share those
''' handles: Form_MouseMove applies hCursor on every mouse move, and Form_Unload puts hOldCursor
''' back before destroying hCursor. Before either handler runs, hOldCursor must hold the cursor to
''' return to and hCursor a cursor this class may destroy.
''' </summary>
Public Class fenlario_cursor

    '--------------------------------------------------------------------------
    ' 未テスト
    '--------------------------------------------------------------------------

    ' PCヤ用カーソル切り替え LibAPI

    ' カーソルセットAPI
    Private Declare Function CopyCursor Lib "user32.dll" Alias "CopyIcon" _
                                        (ByVal pcur As Long) As Long
    ''' <summary>
    ''' uType takes one of the IMAGE_ values and fuLoad an Or of LR_ flags; with LR_LOADFROMFILE
    ''' set, lpszName is read as a file path.
    ''' </summary>
    Private Declare Function LoadImageStr Lib "user32.dll" Alias "LoadImageA" _
                                        (ByVal hinst As Long, _
                                    ByVal lpszName As String, _
                                    ByVal uType As Long, _
                                    ByVal cxDesired As Long, _
                                    ByVal cyDesired As Long, _
                                    ByVal fuLoad As Long) As Long
    Private Declare Function SetCursor Lib "user32.dll" (ByVal hCursor As IntPtr) As IntPtr
    ''' <summary>
    ''' DestroyCursor is for cursors the program owns; a cursor loaded with LR_SHARED belongs to the
    ''' system and is not to be destroyed.
    ''' </summary>
    Private Declare Function DestroyCursor Lib "user32.dll" (ByVal hCursor As IntPtr) As Integer
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As Long) As Long


    'Loadimage秒数定数
    Private Const OBM_CLOSE As Integer = 32754           ' 閉じるアイコン 0 
    ''' <summary>
    ''' OBM_ values are system bitmap numbers, loaded through LoadImage with IMAGE_BITMAP and a zero
    ''' module handle.
    ''' </summary>
    Private Const OBM_UPARROW As Integer = 32753         ' サイズの上向き矢印 1
    Private Const OBM_DNARROW As Integer = 32752          ' サイズ↓コントロール上▽マーク 2
    Private Const OBM_RGARROW As Integer = 32751          ' サイズ→ コントロール上▶マーク 3 
    Private Const OBM_LFARROW As Integer = 32750         ' サイズ← コントロール上◀マーク  4
    Private Const OBM_REDUCE As Integer = 32749           ' サイズアイコンの一番上縮小7　5  
    Private Const OBM_ZOOM As Integer = 32748            ' サイズの最大化　1つ目 6
    Private Const OBM_RESTORE As Integer = 32747         ' サイズ復旧 閉じる下の2 7

    Private Const OBM_REDUCED As Integer = 32746         '上のアイコン（縮小）薄いバージョン9
    Private Const OBM_ZOOMD As Integer = 32745           '最大化　薄い　8
    Private Const OBM_RESTORED As Integer = 32744        '復元　薄い　9
    Private Const OBM_UPARROWD As Integer = 32743        '細い上▲腕の外に出るもの小さい　10
    Private Const OBM_DNARROWD As Integer = 32742        '細い下▼ 腕の外に出るもの小さい 11
    Private Const OBM_RGARROWD As Integer = 32741        '▶がる腕の外に出るもの小さい 12
    Private Const OBM_LFARROWD As Integer = 32740        '◀がる腕の外に出るもの小さい 13
    Private Const OBM_MNARROW As Integer = 32739         'キーボードモードアイコン 14
    Private Const OBM_COMBO As Integer = 32738           '▼リストコンボボックス　一つマウスのっているとき15
    Private Const OBM_UPARROWI As Integer = 32737         'とがった矢印0 16
    Private Const OBM_DNARROWI As Integer = 32736         ' 17
    Private Const OBM_RGARROWI As Integer = 32735         ' 18
    Private Const OBM_LFARROWI As Integer = 32734         ' 19
    Private Const OBM_OLD_CLOSE As Integer = 32736        ' 閉じるバッテン× 新入り 20
    Private Const OBM_SIZE As Integer = 32766             'マスならベ　21
    Private Const OBM_OLD_UPARROW As Integer = 32765      ' ▲ 22
    Private Const OBM_OLD_DNARROW As Integer = 32764      '▼ 腕の外に出るもの大き 23
    Private Const OBM_OLD_RGARROW As Integer = 32763      '▶ 腕の外に出るもの大き 24
    Private Const OBM_OLD_LFARROW As Integer = 32762      '◀がる腕の外に出るもの大き 25
    Private Const OBM_BTSIZE As Integer = 32761           'ボタンサイズ 26
    Private Const OBM_CHECK As Integer = 32760            ' チェック ボタンのチェックマーク 27
    Private Const OBM_CHECKBOXES As Integer = 32759       ' チェックボックス素材 28
    Private Const OBM_BTNCORNERS As Integer = 32758       ' ボタンのフレームの丸みコーナー素材 29
    Private Const OBM_OLD_REDUCE As Integer = 32757       ' ボタンサイズの一番上縮小（アイコン）古い 30
    Private Const OBM_OLD_ZOOM As Integer = 32756         ' ボタンサイズ最大化アイコン 31
    Private Const OBM_OLD_RESTORE As Integer = 32755      ' ボタンサイズ復元アイコン 32

    ''' <summary>
    ''' The trailing &amp; makes each OIC_ literal a Long, which is converted to the Integer
    ''' constant. These numbers overlap the OCR_ range (32512 to 32516), so the IMAGE_ type passed
    ''' with them decides whether an icon or a cursor is loaded.
    ''' </summary>
    Private Const OIC_SAMPLE As Integer = 32512&
    Private Const OIC_HAND As Integer = 32513&
    Private Const OIC_QUES As Integer = 32514&
    Private Const OIC_BANG As Integer = 32515&
    Private Const OIC_NOTE As Integer = 32516&
    Private Const OIC_WINLOGO As Integer = 32517&  'WindowsNT 5.0 and later

    ''' <summary>
    ''' Aliases: OIC_WARNING loads the same icon as OIC_BANG (32515), OIC_ERROR as OIC_HAND (32513)
    ''' and OIC_INFORMATION as OIC_NOTE (32516).
    ''' </summary>
    Private Const OIC_WARNING As Integer = OIC_BANG
    Private Const OIC_ERROR As Integer = OIC_HAND
    Private Const OIC_INFORMATION As Integer = OIC_NOTE

    'Loadimage秒数定数
    Private Const OCR_NORMAL As Integer = 32512          ' 未選択時の矢印
    Private Const OCR_IBEAM As Integer = 32513           ' ビルケンシュトック（Ⅰ）ノーマル
    Private Const OCR_WAIT As Integer = 32514            ' わりかし長波線(リロード中等）
    Private Const OCR_CROSS As Integer = 32515           ' 演算を行うとき十字
    Private Const OCR_UP As Integer = 32516              ' 細い上向き矢印
    Private Const OCR_SIZE As Integer = 32640            ' マスならべ
    Private Const OCR_ICON As Integer = 32641            ' ポイントのとがった矢印黒白ではない
    Private Const OCR_SIZENWSE As Integer = 32642        '↓
    Private Const OCR_SIZENESW As Integer = 32643        '↙
    Private Const OCR_SIZEWE As Integer = 32644          '▶◀が重なって出てるの
    Private Const OCR_SIZENS As Integer = 32645          ' 細い下向き矢印▼
    Private Const OCR_SIZEALL As Integer = 32646         ' 矢印十字 ポインター横 問い合わせのとき
    Private Const OCR_ICONCUR As Integer = 32647         ' OCRIcon光る輪 ポインター横 iconics（これレジ合わせのとき）
    Private Const OCR_NO As Integer = 32648              ' unavailable（移動禁止のとき）
    Private Const OCR_HAND As Integer = 32649            ' 理知的Ⅰ英語付（長押しのとき）
    Private Const OCR_APPSTARTING As Integer = 32650     ' 普通のNomal選択時の矢印+砂時計（見方によってはビーカー） Appstarting

    Private Const IMAGE_BITMAP As Integer = 0
    Private Const IMAGE_ICON As Integer = 1
    Private Const IMAGE_CURSOR As Integer = 2

    ' Values of the fuLoad parameter
    Private Const LR_DEFAULTCOLOR As Integer = &H0
    ''' <summary>
    ''' LR_ values are single bits combined with Or: LR_LOADFROMFILE Or LR_DEFAULTSIZE is &amp;H10
    ''' Or &amp;H40 = &amp;H50, and LR_DEFAULTCOLOR is 0 and adds nothing.
    ''' </summary>
    Private Const LR_CREATEDIBSECTION As Integer = &H2000
    Private Const LR_DEFAULTSIZE As Integer = &H40
    Private Const LR_LOADFROMFILE As Integer = &H10
    Private Const LR_LOADMAP3DCOLOR As Integer = &H1000
    Private Const LR_LOADTRANSPARENT As Integer = &H20
    Private Const LR_MONOCHROME As Integer = &H1
    ''' <summary>
    ''' The &amp; suffix makes LR_SHARED a Long (32768), so Or-ing it with the Integer flags widens
    ''' the result to Long, matching fuLoad As Long.
    ''' </summary>
    Private Const LR_SHARED As Long = &H8000&
    Private Const LR_VGACOLOR As Integer = &H80

    ''' <summary>
    ''' Cursor applied on every mouse move and destroyed at unload.
    ''' </summary>
    Private hCursor As IntPtr
    ''' <summary>
    ''' Cursor put back at unload, before hCursor is freed.
    ''' </summary>
    Private hOldCursor As IntPtr


    ''' <summary>
    ''' SetCursor is repeated on each move because Windows sets the window's class cursor again as
    ''' the pointer moves; the previous cursor that SetCursor returns is dropped here.
    ''' </summary>
    Private Sub Form_MouseMove(ByVal Button As Integer, ByVal Shift As Integer, _
                                ByVal X As Single, ByVal Y As Single)
        'カーソル設定
        SetCursor(hCursor)
    End Sub

    ''' <summary>
    ''' hOldCursor is restored first, so hCursor is no longer the displayed cursor when
    ''' DestroyCursor frees it; Cancel is not read.
    ''' </summary>
    Private Sub Form_Unload(ByVal Cancel As Integer)
        'もとに戻す
        SetCursor(hOldCursor)
        'メモリー解放
        DestroyCursor(hCursor)
    End Sub

End Class
