' Shows a yes/no message panel on a hidden child PictureBox of a host box, and blocks the caller
' until the panel is dismissed. The constructor builds the panel and its two buttons. The layout
' setters change its size, position, text insets and button placement. ShowDialog draws the
' parent's pixels, a background bitmap, the message and an optional callback into the panel image.
' It then pumps messages until a button click or Close clears pMsgwinWait. The result travels
' through pMsgwinResult: ShowDialog resets it to OK, and only the No click changes it.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Public Class MessageDialog

    <DllImport("USER32.DLL")>
    Private Shared Sub mouse_event(ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer, ByVal p4 As Integer)

    End Sub

    Private Const lp_msgbox_defmargin_left As Integer = 4
    Private Const lp_msgbox_defmargin_top As Integer = 2
    Private Const lp_msgbox_defoffset_left As Integer = 16
    Private Const lp_msgbox_defoffset_top As Integer = 8

    Private pbox As PictureBox
    Private pWidth As Integer = 640
    Private pHeight As Integer = 360
    Private pPtY As Integer = 0
    Private pPtX As Integer = 0

    Private pTextColor As Color = Color.Black
    Private pMarginLeft As Integer = 50
    Private pTextLeft As Integer = 30
    Private pTextTop As Integer = 30
    ''' <summary>
    ''' Starts at 300 (360 - 60) and is computed once from the initial height, so Resize leaves it
    ''' unchanged; it is only the Y used by SetYesButtonX and SetNoButtonX.
    ''' </summary>
    Private pMarginBottom As Integer = pHeight - 60

    Private pbtnyLeft As Integer = 0
    Private pbtnyRight As Integer = 0

    Private WithEvents lbOK As MessageButton
    Private WithEvents lbNo As MessageButton

    Private pbcmd As String = "msgwindow"   '背景

    ''' <summary>
    ''' Set True by ShowDialog; either button click or Close clears it, and the wait loop polls it.
    ''' </summary>
    Private pMsgwinWait As Boolean = False '待機中
    Private pMsgwinResult As DialogResult

    Public Sub New(ByVal Box As PictureBox)   'ウィンドウ

        ' Centres the panel in Box with integer division: a 1280x720 box and the default 640x360
        ' panel give (320, 180).
        pPtX = (Box.Width - pWidth) \ 2
        pPtY = (Box.Height - pHeight) \ 2

        pbox = New PictureBox   '表示PictureBox作成

        With pbox
            .Tag = "msg"
            Dim msg1 As Bitmap = GraphicsHelper.vi(pWidth, pHeight)
            .Image = msg1
            .Location = New Point(pPtX, pPtY)
            .Size = New Size(pWidth, pHeight)
            .Visible = False
        End With

        Box.Controls.Add(pbox)

        'OKボタン
        lbOK = New MessageButton
        With lbOK
            ' Buttons are children of pbox, so these are panel coordinates: at 640x360, OK sits at
            ' (440, 320) and No at (540, 320).
            .Location = New Point(pWidth - 200, pHeight - 40)
            .Size = New Size(80, 20)
            .Font = Fonts.Meiryo14Regular
            .TextAlign = ContentAlignment.TopLeft
            .BackColor = Color.Transparent
            .ForeColor = Color.White
            .Text = "はい"
        End With
        pbox.Controls.Add(lbOK)

        'Noボタン
        lbNo = New MessageButton
        With lbNo
            .Location = New Point(pWidth - 100, pHeight - 40)
            .Size = New Size(80, 20)
            .Font = Fonts.Meiryo14Regular
            .TextAlign = ContentAlignment.TopLeft
            .BackColor = Color.Transparent
            .ForeColor = Color.White
            .Text = "いいえ"
        End With
        pbox.Controls.Add(lbNo)
    End Sub

    Public Sub Resize(ByVal P_Width As Integer, ByVal P_Height As Integer)

        ' The old image is detached before disposal so the PictureBox is not left holding a
        ' disposed bitmap.
        If pbox.Image IsNot Nothing Then
            Dim oldImage As Image = pbox.Image
            pbox.Image = Nothing
            oldImage.Dispose()
        End If

        pWidth = P_Width
        pHeight = P_Height

        Dim bm As Bitmap = GraphicsHelper.vi(pWidth, pHeight)
        pbox.Image = bm
        pbox.Size = New Size(pWidth, pHeight)
        ' These offsets differ from the constructor's: a 640x360 panel puts OK at (480, 330) and
        ' No at (560, 330).
        lbOK.Location = New Point(pWidth - 160, pHeight - 30)
        lbNo.Location = New Point(pWidth - 80, pHeight - 30)
    End Sub

    ''' <summary>
    ''' ShowDialog also uses pPtX and pPtY to pick the part of the parent capture drawn behind the
    ''' panel, so keep them equal to the panel's real location.
    ''' </summary>
    Public Sub SetPosition(ByVal P_PtX As Integer, ByVal P_PtY As Integer)

        pPtY = P_PtY
        pPtX = P_PtX
        pbox.Location = New Point(pPtX, pPtY)
    End Sub

    ''' <summary>
    ''' Both values are applied on each side of the text box in ShowDialog, so the text width is
    ''' pWidth - 2 * left.
    ''' </summary>
    Public Sub SetMargins(ByVal P_Margin_Left As Integer, ByVal P_Margin_Top As Integer)

        pTextLeft = P_Margin_Left
        pTextTop = P_Margin_Top
    End Sub

    Public Function GetDialogLeft() As Integer
        Return pPtX
    End Function

    Public Function GetDialogTop() As Integer
        Return pPtY
    End Function

    ''' <summary>
    ''' Uses the current pMarginBottom as Y, so call SetButtonY first; SetButtonY by itself does not
    ''' move either button.
    ''' </summary>
    Public Sub SetYesButtonX(ByVal Margin As Integer)
        pbtnyLeft = Margin
        lbOK.Location = New Point(pbtnyLeft, pMarginBottom)
    End Sub

    Public Sub SetNoButtonX(ByVal Margin As Integer)
        pbtnyRight = Margin
        lbNo.Location = New Point(pbtnyRight, pMarginBottom)
    End Sub
    Public Sub SetButtonY(ByVal Margin As Integer)
        pMarginBottom = Margin
    End Sub

    'Noボタンクリック　戻り値 DialogResult.Cancel
    Private Sub LBbuttonNo_Close(sender As Object, e As MouseEventArgs) Handles lbNo.MouseClick
        ' Cancel is written only here; the OK handler keeps the OK value that ShowDialog set
        ' before waiting.
        pMsgwinResult = DialogResult.Cancel
        pMsgwinWait = False
    End Sub

    'OKボタンクリック　戻り値 DialogResult.OK
    Private Sub LBbuttonOK_Close(sender As Object, e As MouseEventArgs) Handles lbOK.MouseClick
        pMsgwinWait = False
    End Sub

    Public Function ShowDialog(ByVal msgstr As String, Optional ByVal btn2disp As Boolean = False, Optional ByVal bcallback As PaintCallback = Nothing) As DialogResult

        ' Reset on every call so a Cancel from an earlier dialog does not carry over.
        pMsgwinResult = Windows.Forms.DialogResult.OK
        Dim buffresult As DialogResult

        Dim pt As Point = pbox.PointToScreen(New Point(0, 0))
        ' Synthetic mouse input is sent at the panel's top-left screen point before the panel is
        ' drawn and shown.
        mouse_event(2, pt.X, pt.Y, 0, 0)
        mouse_event(4, pt.X, pt.Y, 0, 0)
        pbox.Enabled = True

        Using g As Graphics = Graphics.FromImage(pbox.Image)

            Dim temp As Bitmap = GraphicsHelper.CaptureImage(pbox.Parent)
            ' Copies the region of the parent capture at (pPtX, pPtY), sized to the panel, into
            ' the panel image so the panel appears to overlay the scene beneath it.
            g.DrawImage(temp, 0, 0, New Rectangle(pPtX, pPtY, pWidth, pHeight), GraphicsUnit.Pixel)
            temp.Dispose()

            If pbcmd <> "" Then
                g.DrawImage(SceneRenderer.Images.GetBitmap(pbcmd), 0, 0, New Rectangle(0, 0, pWidth, pHeight), GraphicsUnit.Pixel)
            End If
            ' With a 640x360 panel and the default 30/30 insets, the text box is (30, 30, 580,
            ' 300).
            GraphicsHelper.wx(g, msgstr, Fonts.Meiryo16, New RectangleF(pTextLeft, pTextTop, pWidth - pTextLeft * 2, pHeight - pTextTop * 2), Color.White, StringAlignment.Near, StringAlignment.Near, False)

            ' The callback draws last, so anything it paints lies over the background and message.
            If (bcallback IsNot Nothing) Then
                bcallback(g)
            End If

        End Using

        pbox.Refresh()
        pbox.Visible = True

        '全面に描画
        pbox.BringToFront()

        lbOK.aby()
        lbOK.Visible = True
        lbNo.aby()
        ' OK is always shown; No appears only when btn2disp is True.
        lbNo.Visible = btn2disp

        'マウスカーソル移動
        Cursor.Position = lbOK.PointToScreen(New Point(20, lbOK.Height \ 2))

        pMsgwinWait = True

        ' DoEvents lets the click handlers run on this UI thread while the caller is blocked, and
        ' each pass sleeps 100 ms; other UI events can also fire during the wait.
        Do While pMsgwinWait
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Loop

        '－－－－－－終了処理－－－－－－－

        buffresult = pMsgwinResult

        ' Hiding the panel and then refreshing the parent repaints the area the panel covered.
        pbox.Visible = False

        If Not IsNothing(pbox.Parent) Then
            pbox.Parent.Refresh()
        End If

        Return buffresult

    End Function

    Public Sub Close()
        ' Ends the wait without touching the result, so ShowDialog then returns OK unless No was
        ' clicked.
        pMsgwinWait = False
    End Sub

    Public ReadOnly Property DialogWidth As Integer
        Get
            Return pWidth
        End Get
    End Property

    Public ReadOnly Property DialogHeight As Integer
        Get
            Return pHeight
        End Get
    End Property

    ' Names the callers use
    Public ReadOnly Property gce As Integer
        Get
            ' Returns the same value as DialogWidth.
            Return DialogWidth
        End Get
    End Property

End Class
