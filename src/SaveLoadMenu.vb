' Shows a full-window save and load screen over a host PictureBox, reading and writing numbered
' slot files in the Save folder next to the executable. Open sets the mode ("save", "load" or
' "title") and builds the card list for the current page of twenty slots, adding five auto slots
' outside save mode. The grid raises ItemClicked and ItemPaint, which Loading and DrawList answer
' by finding cards in clCards by their numeric key. Each slot file is a 480-byte header of
' backslash-separated summary fields, read on its own for the list, followed by an encrypted body
' of three comma-separated state strings for Finance, Facilities and Progress. Host code reacts
' through the Loaded, Closed, TitleRequested and SlotChosen events.
Option Explicit On
Imports System.Text


Public Class SaveLoadMenu
    ''' <summary>
    ''' Root panel holding every other control. Hiding it closes the menu, and disabling it blocks
    ''' input while a load runs.
    ''' </summary>
    Private WithEvents Disp As PictureBox
    Private WithEvents cTitle As Label
    Private WithEvents cBack As Label
    Private WithEvents plList As SelectableGrid
    ''' <summary>
    ''' Confirmation dialog parented to Disp and shown through GC_msg.
    ''' </summary>
    Protected _confirmDialog As MessageDialog
    Public Event TitleRequested As TitleHandler
    Public Event Closed As CloseHandler
    Public Event Loaded As LoadedHandler
    Public Event Reset As ChangedHandler
    Public Event Changed As ResetHandler
    Public Event SlotChosen As SlotHandler
    ''' <summary>
    ''' Zero-based page index: page p covers slots p*20+1 to p*20+20, so page 2 covers 41 to 60.
    ''' </summary>
    Private nPage As Integer
    ''' <summary>
    ''' Loading treats any mode other than "save" as loading, and "title" also keeps the back label
    ''' disabled.
    ''' </summary>
    Private nMode As String = ""
    ''' <summary>
    ''' Slot name of the last clicked card, taken from card field 1, so it is the name used in the
    ''' file path, such as "3" or "auto3".
    ''' </summary>
    Private nSelected As String
    ''' <summary>
    ''' Ten page labels; each label's index is also stored in its Tag so the shared handlers can
    ''' find it.
    ''' </summary>
    Private lblNos(9) As Label

    Private Const plW As Integer = 20
    Private Const plH As Integer = plW * 24
    Private Const iconW As Integer = 5
    Private Const iconH As Integer = 5
    Private Const cardW As Integer = 70
    Private Const cardH As Integer = 10
    Private Const cardS As Integer = 220
    Private Const nCard As Integer = 110
    Private Const iconX As Integer = 10
    Private Const iconY As Integer = 70

    ''' <summary>
    ''' Cards of the current list, rebuilt by ReloadList and searched by the numeric key in field 0.
    ''' </summary>
    Private clCards As New Collection
    ''' <summary>
    ''' Skips the 480-byte header and restores the game from the body. It returns True only when the
    ''' body splits into exactly three comma-separated parts, so a body of any other shape restores
    ''' nothing.
    ''' </summary>
    Private Function LoadOne(Index As String) As Boolean
        'データを読み込む
        Dim sPath As String = Application.StartupPath & "\Save\psbk_" & Index & ".sav"
        Dim bFile() As Byte = SceneRenderer.Players.ReadFileBytes(sPath)
        ' A file cut short at or before the end of its header has no body: nothing is loaded.
        If bFile.Length <= 480 Then Return False
        ' The body array matches the bytes after the header; a 1,000-byte file gives a 520-byte
        ' body with indices 0 to 519.
        Dim bData(bFile.Length - 480 - 1) As Byte
        GraphicsHelper.MoveMemory(bData(0), bFile(480), bFile.Length - 480)
        ' Uses the same key string that SaveOne passes to Encrypt, and the result is read as
        ' UTF-16 text.
        Dim bDec() As Byte = GraphicsHelper.wf(bData, "王国裏街道の宿場街")
        Dim sParts() As String = Encoding.Unicode.GetString(bDec).Split(","c)
        ' UBound 2 means exactly three parts, so none of the three saved strings may contain a
        ' comma of its own.
        If UBound(sParts) = 2 Then
            ' Finance, Facilities and Progress are restored in this order, and TouchTimer runs only after
            ' all three.
            SceneRenderer.Finance.LoadState(sParts(0))
            SceneRenderer.Facilities.dla(sParts(1))
            SceneRenderer.Progress.dsf(sParts(2))
            SceneRenderer.Finance.TouchTimer()
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes the header from BuildSaveKey as UTF-16, with any unused header bytes left at zero,
    ''' then the encrypted body. The old file is deleted before the new one is written whole.
    ''' </summary>
    Private Sub SaveOne(Index As String)
        'データを保存
        Dim sPath As String = Application.StartupPath & "\Save\psbk_" & Index & ".sav"
        Dim bHead() As Byte = Encoding.Unicode.GetBytes(SceneRenderer.Finance.BuildSaveKey())
        Dim sParts(2) As String
        sParts(0) = SceneRenderer.Finance.SaveState()
        sParts(1) = SceneRenderer.Facilities.dkz()
        sParts(2) = SceneRenderer.Progress.dse()
        Dim sData As String = String.Join(",", sParts)
        Dim bData() As Byte = Encoding.Unicode.GetBytes(sData)
        Dim bEnc() As Byte = GraphicsHelper.Encrypt(bData, "王国裏街道の宿場街")
        ' The file is 480 bytes plus the ciphertext; 96 encrypted bytes give a 576-byte file with
        ' the body starting at offset 480.
        Dim bFile(480 + UBound(bEnc)) As Byte
        GraphicsHelper.MoveMemory(bFile(0), bHead(0), bHead.Length)
        GraphicsHelper.MoveMemory(bFile(480), bEnc(0), UBound(bEnc) + 1)
        SceneRenderer.Players.DeleteFile(sPath)
        SceneRenderer.Players.WriteFileBytes(sPath, bFile)
    End Sub
    ''' <summary>
    ''' Builds one card. Field 0 is the numeric key used for lookup, field 1 is the slot name, and
    ''' fields 2 onward hold header fields. An auto slot gets the key "100" plus its digit, so
    ''' "auto3" becomes 1003, above the highest page slot of 200.
    ''' </summary>
    Private Function aBase(ByVal sTitle As String) As ListItem
        '一覧データを作成
        Dim sPath As String = Application.StartupPath & "\Save\psbk_" & sTitle & ".sav"
        Dim ab As New ListItem(20, False)
        With ab
            .up(0, sTitle)
            .up(1, sTitle)
            If sTitle.IndexOf("auto") >= 0 Then
                sTitle = sTitle.Replace("auto", "")
                sTitle = "100" & sTitle
                .up(0, sTitle)
            End If
            ' "No DATA" in field 2 marks an empty card, and Loading and DrawList both test for it.
            If SceneRenderer.Players.FileExists(sPath) Then
                ' Only the header is read, so listing slots never decrypts a body.
                Dim bHead() As Byte = SceneRenderer.Players.ReadFileBytesOfLength(sPath, 480L)
                Dim sItems() As String = Encoding.Unicode.GetString(bHead, 0, bHead.Length).Split("\"c)
                ' A valid header splits into 13 or 14 fields, stored from field 2 on. Any other
                ' count marks the card empty and records the count in field 3, for example
                ' "Error5".
                If UBound(sItems) = 12 OrElse UBound(sItems) = 13 Then
                    For i As Integer = 0 To UBound(sItems)
                        .up(i + 2, sItems(i))
                    Next
                Else
                    .up(2, "No DATA")
                    .up(3, "Error" & UBound(sItems))
                End If
            Else
                .up(2, "No DATA")
            End If
        End With
        Return ab
    End Function
    ''' <summary>
    ''' Rebuilds clCards for nPage and hands the grid the keys in order. That is 20 numbered slots,
    ''' followed in load and title modes by auto slots 1001 to 1005, so the grid gets 20 or 25
    ''' items.
    ''' </summary>
    Private Sub ReloadList()
        Dim sList() As Integer
        Dim i As Integer, nPos As Integer
        clCards.Clear()

        For nPos = nPage * 20 + 1 To nPage * 20 + 20
            clCards.Add(aBase(nPos.ToString))
        Next nPos
        If nMode = "load" OrElse nMode = "title" Then
            For i = 1 To 5
                clCards.Add(aBase("auto" & i))
            Next
        End If
        ReDim sList(clCards.Count - 1)
        i = 0
        For Each ab As ListItem In clCards
            ' Every key is numeric, including the auto ones, because aBase rewrites "autoN" to
            ' "100N".
            Dim sCap As Integer = CInt(ab.uo(0))
            sList(i) = sCap
            i += 1
        Next
        plList.SetItems(sList)
    End Sub

    ''' <summary>
    ''' Shows the menu. The mode is set before ReloadList because it decides whether the auto slots
    ''' are listed.
    ''' </summary>
    Public Sub Open(dMode As String)
        Me.nMode = dMode
        If nMode = "title" Then
            cBack.Enabled = False
        Else
            cBack.Enabled = True
        End If
        ReloadList()
        Disp.Enabled = True
        Disp.Visible = True
        Disp.BringToFront()
    End Sub
    ''' <summary>
    ''' Builds the hidden panel over Base with the front image as background, ten page labels, back
    ''' and title labels, the confirmation dialog and a 5 by 5 grid of 220 by 110 cards. Nothing is
    ''' visible until Open is called.
    ''' </summary>
    Public Sub New(Base As PictureBox, Optional onPage As Integer = 0)
        nPage = onPage

        'データのベースを作ります。
        Disp = New PictureBox
        Dim bmpBase As Bitmap = New Bitmap(Base.Width, Base.Height)
        bmpBase.SetResolution(96.012, 96.012)
        Using newg As Graphics = Graphics.FromImage(bmpBase)
            ' Copies the top-left area of the "front" image, the size of Base, onto the panel
            ' bitmap.
            newg.DrawImage(SceneRenderer.Images.GetBitmap("front"), 0, 0, New Rectangle(0, 0, bmpBase.Width, bmpBase.Height), GraphicsUnit.Pixel)
        End Using
        With Disp
            .Location = New Point(0, 0)
            .Size = New Size(Base.Width, Base.Height)
            .Image = bmpBase
            .Enabled = False
            .Visible = False
        End With
        Base.Controls.Add(Disp)

        For i As Integer = 0 To 9
            lblNos(i) = New Label
            With lblNos(i)
                .Location = New Point(50 + i * 120, 20)
                .Size = New Size(100, 30)
                .Font = Fonts.Meiryo12
                .ForeColor = Color.White
                .BackColor = Color.Transparent
                ' Label i covers i*20+1 to i*20+20; for example i=3 shows "61 - 80", matching the
                ' paging in ReloadList.
                .Text = (i * 20 + 1) & " - " & (i * 20 + 20)
                .Visible = True
                .Enabled = True
                .Tag = i
                AddHandler .MouseLeave, AddressOf lblNos_MouseLeave
                AddHandler .MouseEnter, AddressOf lblNos_MosueEnter
                AddHandler .MouseClick, AddressOf plPage_Click
            End With
            Disp.Controls.Add(lblNos(i))
        Next

        cBack = New Label()
        With cBack
            .Size = New Size(150, 30)
            .Location = New Point(Disp.Width - .Width - 50, Disp.Height - .Height - 10)
            .Font = Fonts.Meiryo16Bold
            .ForeColor = Color.White
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "ゲームへ戻る"
            .Visible = True
            ' Starts disabled; Open enables it except in title mode.
            .Enabled = False
        End With
        Disp.Controls.Add(cBack)
        cTitle = New Label()
        With cTitle
            .Location = New Point(50, cBack.Top)
            .Size = New Size(150, 30)
            .Font = Fonts.Meiryo16Bold
            .ForeColor = Color.White
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft
            .Text = "タイトルへ"
            .Visible = True
            .Enabled = True
        End With
        Disp.Controls.Add(cTitle)
        _confirmDialog = New MessageDialog(Disp)
        _confirmDialog.Resize(680, 480)
        ' Centres the 680-wide dialog; a 1280-wide panel puts it at x 300.
        _confirmDialog.SetPosition((Disp.Width - 680) \ 2, 100)
        _confirmDialog.SetMargins(70, 70)

        _confirmDialog.SetButtonY(400)
        _confirmDialog.SetYesButtonX(450)
        _confirmDialog.SetNoButtonX(530)

        plList = New SelectableGrid
        With plList
            .Rows = 5
            .Columns = 5
            .ItemWidth = 220
            .ItemHeight = 110
            .ScrollStep = 5
            .VerticalGap = 10
            .HorizontalGap = 10
            .Location = New Point(70, 70)
            .BorderWidth = 50
            .LockSelection = False
            .ShowFrames = False
            .ControlName = "PictureBox"
        End With
        Disp.Controls.Add(plList)

    End Sub
    Private Sub lblNos_MosueEnter(sender As Object, e As EventArgs)
        Dim nNo As Integer = CInt(CType(sender, Label).Tag)
        lblNos(nNo).ForeColor = Color.Gold
    End Sub
    Private Sub lblNos_MouseLeave(sender As Object, e As EventArgs)
        Dim nNo As Integer = CInt(CType(sender, Label).Tag)
        lblNos(nNo).ForeColor = Color.White
    End Sub
    ''' <summary>
    ''' Raises SlotChosen with the clicked page index, then switches to that page and rebuilds the
    ''' list.
    ''' </summary>
    Private Sub plPage_Click(sender As Object, e As MouseEventArgs)
        Dim nNo As Integer = CInt(CType(sender, Label).Tag)
        RaiseEvent SlotChosen(nNo)
        nPage = nNo
        ReloadList()
    End Sub

    Private Sub ExitGame()
        Disp.Visible = False
        RaiseEvent Closed()
    End Sub

    Private Sub cBack_Click() Handles cBack.Click
        ExitGame()
    End Sub
    ''' <summary>
    ''' On OK, raises TitleRequested and hides the menu; otherwise re-enables the panel.
    ''' </summary>
    Private Sub BacktoTitle() Handles cTitle.Click
        If GC_msg("タイトルに戻っていいですか？") = DialogResult.OK Then
            RaiseEvent TitleRequested()
            Disp.Visible = False
        Else
            Disp.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Disables every panel control not tagged "msg" while the dialog is up, then enables them
    ''' again. cBack is reset afterwards, because the loop would otherwise enable it in title mode.
    ''' </summary>
    Private Function GC_msg(mStr As String) As DialogResult
        Dim Res As DialogResult
        For Each ctl As Control In Disp.Controls
            If ctl.Tag Is Nothing OrElse ctl.Tag.ToString <> "msg" Then ctl.Enabled = False
        Next
        Res = _confirmDialog.ShowDialog(mStr, True, Nothing)
        For Each ctl As Control In Disp.Controls
            If ctl.Tag Is Nothing OrElse ctl.Tag.ToString <> "msg" Then ctl.Enabled = True
        Next
        cBack.Enabled = (nMode <> "title")
        Return Res
    End Function

    Private Sub lblBack_MouseEnter(sender As Object, e As EventArgs) Handles cBack.MouseEnter
        cBack.ForeColor = Color.Gold
    End Sub
    Private Sub lblBack_MouseLeave(sender As Object, e As EventArgs) Handles cBack.MouseLeave
        cBack.ForeColor = Color.White
    End Sub
    Private Sub lblTitle_MouseEnter(sender As Object, e As EventArgs) Handles cTitle.MouseEnter
        cTitle.ForeColor = Color.Gold
    End Sub
    Private Sub lblTitle_MouseLeave(sender As Object, e As EventArgs) Handles cTitle.MouseLeave
        cTitle.ForeColor = Color.White
    End Sub

    Private Sub Disp_MouseUp(sender As Object, e As MouseEventArgs) Handles Disp.MouseUp
        ' Right-click closes the menu only while back is enabled, so it does nothing in title
        ' mode.
        If e.Button = MouseButtons.Right AndAlso cBack.Enabled = True Then
            ExitGame()
        End If
    End Sub
    Public Sub HideConfirm()
        _confirmDialog.Close()
    End Sub
    ''' <summary>
    ''' Returns the card whose key equals Position, or a new blank card of plW fields when there is
    ''' no match.
    ''' </summary>
    Private Function fAt(Position As Integer) As ListItem
        Dim sRet As New ListItem(plW, False)
        For Each ab As ListItem In clCards
            If CInt(ab.uo(0)) = Position Then
                sRet = ab
                Exit For
            End If
        Next
        Return sRet
    End Function
    ''' <summary>
    ''' Maps the clicked grid position to a key with ItemAt, then finds the card. In save mode an
    ''' empty slot is written at once and a filled one only after confirmation, then the list is
    ''' rebuilt to show the new header. In other modes only filled slots respond: after OK the panel
    ''' is disabled while LoadOne runs, and on success Loaded fires and the menu hides.
    ''' </summary>
    Private Sub Loading(plPos As Integer, bDouble As Boolean) Handles plList.ItemClicked
        Dim abc As ListItem = fAt(plList.ItemAt(plPos))
        nSelected = abc.uo(1)
        If nMode = "save" Then
            Dim bSave As Boolean = False
            If abc.uo(2) <> "No DATA" Then
                If GC_msg(nSelected & "番にデータを上書き保存します") = DialogResult.OK Then
                    bSave = True
                End If
            Else
                bSave = True
            End If
            If bSave Then
                SaveOne(nSelected)
                ReloadList()
            End If
        Else
            If abc.uo(2) <> "No DATA" Then
                If GC_msg(abc.uo(1) & "番のデータを読み込みます") = DialogResult.OK Then
                    Disp.Enabled = False
                    If LoadOne(nSelected) Then
                        RaiseEvent Loaded()
                        Disp.Visible = False
                    Else
                        ' A damaged save loads nothing: the list stays, and the game is as it was.
                        Disp.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paints the card whose key equals nCursor at cX, cY, then returns. A filled card shows the
    ''' slot name, field 6 as a date, field 7 beside the coin icon, fields 9 and 10 as a pair beside
    ''' the heart icon, field 5 as play time at the lower right and field 4 centred at the bottom.
    ''' An empty card shows the name and its field 2 text.
    ''' </summary>
    Private Sub DrawList(ByRef g As Graphics,
                             nItem As Integer,
                             nCursor As Integer, bSltd As Boolean, cX As Integer, cY As Integer, ncardW As Integer, cH As Integer) Handles plList.ItemPaint
        For Each ab As ListItem In clCards
            If CInt(ab.uo(0)) = nCursor Then
                Dim sText As String = ab.uo(1)
                GraphicsHelper.wx(g, sText, Fonts.Meiryo12, New RectangleF(cX, cY + 0, 100, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                ab.up(1, sText)
                If ab.uo(2) <> "No DATA" Then
                    GraphicsHelper.wx(g, SceneRenderer.Finance.FormatDate(ab.uo(6)), Fonts.Meiryo14Regular, New RectangleF(cX + 50, cY + 5, ncardW, 25), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    SceneRenderer.DrawIconRegion(g, "coin", cX, cY + 30, 20, 30)
                    sText = ab.uo(7)
                    GraphicsHelper.wx(g, sText, Fonts.Meiryo12, New RectangleF(cX + 20, cY + 30, ncardW, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    ab.up(7, sText)
                    SceneRenderer.DrawIconRegion(g, "heart", cX, cY + 50, 20, 30)
                    GraphicsHelper.wx(g, ab.uo(9) & "/" & ab.uo(10), Fonts.Meiryo12, New RectangleF(cX + 20, cY + 50, ncardW, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    GraphicsHelper.wx(g, GraphicsHelper.FormatPlayTime(ab.uo(5), True), Fonts.Meiryo12, New RectangleF(cX, cY + cH - 40, ncardW, 20), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                    sText = ab.uo(4)
                    GraphicsHelper.wx(g, sText, Fonts.Meiryo12, New RectangleF(cX, cY + cH - 20, ncardW, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)
                    ab.up(4, sText)
                Else
                    sText = ab.uo(2)
                    GraphicsHelper.wx(g, sText, Fonts.Meiryo12, New RectangleF(cX, cY + 20, 100, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    ab.up(2, sText)
                End If
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Signatures for the public events; SlotHandler carries the chosen page index.
    ''' </summary>
    Public Delegate Sub TitleHandler()
    Public Delegate Sub CloseHandler()
    Public Delegate Sub LoadedHandler()
    Public Delegate Sub ResetHandler()
    Public Delegate Sub SlotHandler(Index As Integer)
    Public Delegate Sub ChangedHandler()

    ' Names the callers use
    ''' <summary>
    ''' Saves into the named slot without asking; TavernScreen.AdvanceAutoSave writes "auto1" to
    ''' "auto5" with it.
    ''' </summary>
    Public Sub cqy(Index As String)
        SaveOne(Index)
    End Sub
End Class
