' Captures the primary screen as an image and prints it, or shows it in a print preview, scaled to
' fit inside the page margins. Margins in millimetres, orientation and the aspect-ratio choice are
' held in controls. They are read from an ini file beside the executable on load and written back
' when the form closes. Each print or preview action hides the form, waits for the screen to
' repaint, captures it into wimg, then builds a new PrintDocument whose PrintPage handler draws
' wimg. PreviewFlg, set before the preview, makes the first page drawn size itself from the paper
' instead of the printable area.
Imports System.Drawing.Printing
Imports System.Text

Friend Class FrmWinP
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The latest screen capture; PrintPage reads it, so a capture must be taken before any
    ''' PrintPage runs.
    ''' </summary>
    Dim wimg As Image
    Dim PageSetupDialog1 As New PageSetupDialog 'PageSetupDialog Windows Common Dialog
    ''' <summary>
    ''' True from the preview call until the next PrintPage finishes; while True, PrintPage sizes
    ''' the page from PaperSize.
    ''' </summary>
    Dim PreviewFlg As Boolean
    ''' <summary>
    ''' Taken once when the form is built and covering only the primary screen; the capture copies
    ''' from screen origin 0,0 at this size.
    ''' </summary>
    Dim ScreenSize As Size = Screen.PrimaryScreen.Bounds.Size
    ''' <summary>
    ''' Starts as a bare file name; Form1_Load prefixes the startup folder, so it must run before
    ''' any ini read or write.
    ''' </summary>
    Dim iniFileName As String = "WinPset.ini"
    ''' <summary>
    ''' The ANSI ini-file functions of kernel32; every value is written as text under the
    ''' PrintOption section.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Ret As Integer

        ' 二重起動をチェック 
        '※注意：実行ファイル名を変更してはいけない
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Application.Exit()
            End
        End If
        Dim dir As String = Application.StartupPath
        ' The backslash is added only when absent, so the joined path never gets a doubled
        ' separator.
        If dir.EndsWith("\") = False Then
            dir = dir + "\"
        End If
        iniFileName = dir & iniFileName
        PreviewFlg = False

        '印刷位置(上)
        Dim winfo As New StringBuilder
        winfo.Capacity = 256
        ' The return value is the count of characters copied; a missing key copies the default "0"
        ' and returns 1, so Ret = 0 only for an empty stored value. Int truncates the stored text,
        ' so "12.7" becomes 12.
        Ret = GetPrivateProfileString("PrintOption", "TopM", "0", winfo, winfo.Capacity, iniFileName)
        If Not Ret = 0 Then TopMrg.Text = Int(winfo.ToString)
        If Ret = 0 Then TopMrg.Text = "0"

        '印刷位置(左)
        Ret = GetPrivateProfileString("PrintOption", "LeftM", "0", winfo, winfo.Capacity, iniFileName)
        If Not Ret = 0 Then LeftMrg.Text = Int(winfo.ToString)
        If Ret = 0 Then LeftMrg.Text = "0"

        '印刷位置(下)
        Ret = GetPrivateProfileString("PrintOption", "BtmM", "0", winfo, winfo.Capacity, iniFileName)
        If Not Ret = 0 Then BtmMrg.Text = Int(winfo.ToString)
        If Ret = 0 Then BtmMrg.Text = "0"

        '印刷位置(右)
        Ret = GetPrivateProfileString("PrintOption", "RightM", "0", winfo, winfo.Capacity, iniFileName)
        If Not Ret = 0 Then RightMrg.Text = Int(winfo.ToString)
        If Ret = 0 Then RightMrg.Text = "0"

        '印刷向き
        Ret = GetPrivateProfileString("PrintOption", "PLandscape", "0", winfo, winfo.Capacity, iniFileName)
        ' Any nonzero whole value counts as landscape, so "2" checks the box just as "1" does.
        If Not Ret = 0 Then
            If Int(winfo.ToString) = 0 Then
                LandscapeCheck.Checked = False
            Else
                LandscapeCheck.Checked = True
            End If
        End If
        If Ret = 0 Then LandscapeCheck.Checked = False

        '比率保持
        Ret = GetPrivateProfileString("PrintOption", "Sratio", "0", winfo, winfo.Capacity, iniFileName)
        If Not Ret = 0 Then
            If Int(winfo.ToString) = 0 Then
                RatioCheck.Checked = False
            Else
                RatioCheck.Checked = True
            End If
        End If
        If Ret = 0 Then RatioCheck.Checked = False
        ' The two menu items mirror RatioCheck as exclusive choices; the menu click handlers keep
        ' all three in step, and PrintPage reads only MenuPaperRatio.
        MenuScreenRatio.Checked = RatioCheck.Checked
        MenuPaperRatio.Checked = Not RatioCheck.Checked
        TopMost = True
        '------- PageSetupDialog Config ---------
        PageSetupDialog1.Document = Me.PrintDocument1
        PageSetupDialog1.PageSettings.Landscape = LandscapeCheck.Checked
        '印刷位置を設定
        PageSetupDialog1.PageSettings.Margins.Left = CDbl(LeftMrg.Text) / 0.254
        PageSetupDialog1.PageSettings.Margins.Top = CDbl(TopMrg.Text) / 0.254 ' ミリを0.01インチに
        PageSetupDialog1.PageSettings.Margins.Right = CDbl(RightMrg.Text) / 0.254
        PageSetupDialog1.PageSettings.Margins.Bottom = CDbl(BtmMrg.Text) / 0.254

    End Sub

    Private Sub MenuPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPageSetup.Click
        '--------  PageSetupDialog1
        'PageSetupDialogで前の設定値を初期表示
        PageSetupDialog1.PageSettings.Landscape = LandscapeCheck.Checked
        '印刷位置を設定
        PageSetupDialog1.PageSettings.Margins.Left = CDbl(LeftMrg.Text) / 0.254
        PageSetupDialog1.PageSettings.Margins.Top = CDbl(TopMrg.Text) / 0.254
        PageSetupDialog1.PageSettings.Margins.Right = CDbl(RightMrg.Text) / 0.254
        PageSetupDialog1.PageSettings.Margins.Bottom = CDbl(BtmMrg.Text) / 0.254
        If PageSetupDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            LandscapeCheck.Checked = PageSetupDialog1.PageSettings.Landscape
            ' Converting back rounds to whole millimetres: 39 hundredths × 0.254 = 9.906, shown as
            ' 10.
            LeftMrg.Text = CStr(CInt(PageSetupDialog1.PageSettings.Margins.Left * 0.254F))
            TopMrg.Text = CStr(CInt(PageSetupDialog1.PageSettings.Margins.Top * 0.254F))
            BtmMrg.Text = CStr(CInt(PageSetupDialog1.PageSettings.Margins.Bottom * 0.254F))
            RightMrg.Text = CStr(CInt(PageSetupDialog1.PageSettings.Margins.Right * 0.254F))
        End If
    End Sub

    ''' <summary>
    ''' Paper ratio clears RatioCheck, which the ini records as Sratio 0.
    ''' </summary>
    Private Sub MenuPaperRatio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPaperRatio.Click
        RatioCheck.Checked = False
        MenuScreenRatio.Checked = False
        MenuPaperRatio.Checked = True
    End Sub

    ''' <summary>
    ''' Screen ratio sets RatioCheck, saved as Sratio 1, and makes PrintPage keep the capture's
    ''' proportions.
    ''' </summary>
    Private Sub MenuScreenRatio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuScreenRatio.Click
        RatioCheck.Checked = True
        MenuScreenRatio.Checked = True
        MenuPaperRatio.Checked = False
    End Sub

    ''' <summary>
    ''' Builds a fresh document from the current capture and settings and shows it in
    ''' PrintPreviewDialog1; the form reappears after the dialog closes.
    ''' </summary>
    Private Sub MenuPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPrintPreview.Click
        Dim PrintDocument1 As PrintDocument
        Dim startTime As Int32 = 0
        Dim waitSeconds As Int32 = 1
        ' Hiding the form and pumping messages lets the screen repaint without this window before
        ' capture. startTime holds Timer rounded to whole seconds, so the wait lasts about 0.5 to
        ' 1.5 s.
        Me.Visible = False
        startTime = Timer
        ' The second condition ends the wait if Timer restarts at 0 after midnight, which would
        ' otherwise keep Timer below startTime + 1 for a whole day.
        While Timer < startTime + waitSeconds And Timer > startTime - waitSeconds
            Application.DoEvents()
        End While

        ' 画面キャプチャ
        While Clipboard.ContainsImage = True
            Application.DoEvents()
            Clipboard.Clear()
        End While

        ' wimg holds the capture itself and stays undisposed, as the clipboard may keep a reference
        ' to it rather than a copy. The user's clipboard content is replaced by the capture.
        wimg = New Bitmap(ScreenSize.Width, ScreenSize.Height)
        Using g As Graphics = Graphics.FromImage(wimg)
            g.CopyFromScreen(0, 0, 0, 0, ScreenSize)
            Clipboard.SetImage(wimg)
        End Using
        PrintDocument1 = New PrintDocument
        ' 印刷設定
        PrintDocument1.DefaultPageSettings.Landscape = LandscapeCheck.Checked
        ' ページ設定
        If Not IsNothing(PageSetupDialog1.PageSettings) Then
            PrintDocument1.DefaultPageSettings.PaperSize = PageSetupDialog1.PageSettings.PaperSize
        End If
        ' Mono's preview draws every page upright in the paper size, so there a landscape page
        ' gets the paper size turned instead.
        If LandscapeCheck.Checked And Not IsNothing(Type.GetType("Mono.Runtime")) Then
            PrintDocument1.DefaultPageSettings.Landscape = False
            PrintDocument1.DefaultPageSettings.PaperSize = New PaperSize("Landscape", PrintDocument1.DefaultPageSettings.PaperSize.Height, PrintDocument1.DefaultPageSettings.PaperSize.Width)
        End If
        ' Each call makes a fresh PrintDocument, so the handler is attached once per document.
        AddHandler PrintDocument1.PrintPage, AddressOf Me.PrintDocument1_PrintPage

        'PrintPageイベントハンドラの処理でコピー画像の縦横や配置を計算処理でイジっているため、
        'プレビュー画面の実行とタイミングが重なり表示や印刷結果がおかしくなっているっぽい？
        'flgを立ててタイミングをずらせてみると対処できた
        PreviewFlg = True
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.PrintPreviewControl.AutoZoom = True
        PrintPreviewDialog1.PrintPreviewControl.AutoSize = True
        ' ShowDialog blocks until the preview closes; rendering the preview raises PrintPage,
        ' which clears PreviewFlg.
        PrintPreviewDialog1.ShowDialog()

        ' ini保存
        My.Settings.Save()
        Me.Visible = True

    End Sub

    ''' <summary>
    ''' Serves both the menu item and PrintButton: captures the screen, prints with the current
    ''' settings without showing a printer dialog, then closes the form.
    ''' </summary>
    Private Sub MenuPrinting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPrinting.Click, PrintButton.Click
        Dim cpys As Int16
        Dim PrintDocument1 As PrintDocument
        Dim startTime As Int32 = 0
        Dim waitSeconds As Int32 = 1

        Me.Visible = False
        startTime = Timer
        ' Same wait as in the preview: about a second for the screen to repaint without the form,
        ' ending early only if Timer wraps at midnight.
        While Timer < startTime + waitSeconds And Timer > startTime - waitSeconds
            Application.DoEvents()
        End While

        ' 画面キャプチャ
        While Clipboard.ContainsImage = True
            Application.DoEvents()
            Clipboard.Clear()
        End While

        wimg = New Bitmap(ScreenSize.Width, ScreenSize.Height)
        Using g As Graphics = Graphics.FromImage(wimg)
            g.CopyFromScreen(0, 0, 0, 0, ScreenSize)
            Clipboard.SetImage(wimg)
        End Using
        '部数設定
        cpys = PrintDialog1.PrinterSettings.DefaultPageSettings.PrinterSettings.Copies
        PrintDocument1 = New PrintDocument

        ' 印刷設定
        PrintDocument1.DefaultPageSettings.Landscape = LandscapeCheck.Checked
        ' ページ設定
        If Not IsNothing(PageSetupDialog1.PageSettings) Then '何かしらのページ設定が行われている場合
            PrintDocument1.DefaultPageSettings.PaperSize = PageSetupDialog1.PageSettings.PaperSize
            '部数設定
            cpys = PageSetupDialog1.PageSettings.PrinterSettings.Copies
        End If
        AddHandler PrintDocument1.PrintPage, AddressOf Me.PrintDocument1_PrintPage
        ' The document is printed cpys times as separate jobs; a count of 1 prints once, and a
        ' count below 1 skips the loop and prints nothing.
        If cpys = 1 Then
            PrintDocument1.Print()
        Else
            For intCount As Int16 = 1 To cpys
                PrintDocument1.Print()
            Next
        End If
        ' ini保存
        My.Settings.Save()

        ' Closing raises FormClosed, which writes the ini values and clears the captured image
        ' from the clipboard.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Draws wimg once inside the margins; HasMorePages is left False, so each job ends after this
    ''' page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim w, h, x, y As Single
        Dim pageHeight, pageWidth As Short
        '用紙サイズ取得
        If PreviewFlg = True Or PrintDocument1.DefaultPageSettings.PrintableArea.IsEmpty Then
            ' PaperSize is stated in portrait terms, so in landscape its Height runs across.
            If PrintDocument1.DefaultPageSettings.Landscape = True Then
                pageHeight = CType(PrintDocument1.DefaultPageSettings.PaperSize.Width, Int16)
                pageWidth = CType(PrintDocument1.DefaultPageSettings.PaperSize.Height, Int16)
            Else
                pageWidth = CType(PrintDocument1.DefaultPageSettings.PaperSize.Width, Int16)
                pageHeight = CType(PrintDocument1.DefaultPageSettings.PaperSize.Height, Int16)
            End If
        Else
            If PrintDocument1.DefaultPageSettings.Landscape = True Then
                pageHeight = CType(PrintDocument1.DefaultPageSettings.PrintableArea.Size.Width, Int16)
                pageWidth = CType(PrintDocument1.DefaultPageSettings.PrintableArea.Size.Height, Int16)
            Else
                pageWidth = CType(PrintDocument1.DefaultPageSettings.PrintableArea.Size.Width, Int16)
                pageHeight = CType(PrintDocument1.DefaultPageSettings.PrintableArea.Size.Height, Int16)
            End If
        End If
        '印刷原点(余白)
        x = CType(Val(LeftMrg.Text) / 0.254 + PrintDocument1.DefaultPageSettings.PrintableArea.Location.X, Single)  '左余白(0.01"単位)
        y = CType(Val(TopMrg.Text) / 0.254 + PrintDocument1.DefaultPageSettings.PrintableArea.Location.Y, Single)  '上余白(0.01"単位)
        Dim rm, bm As Single
        rm = CType(Val(RightMrg.Text) / 0.254 + PrintDocument1.DefaultPageSettings.PrintableArea.Location.X, Single)  '右余白(0.01"単位)
        bm = CType(Val(BtmMrg.Text) / 0.254 + PrintDocument1.DefaultPageSettings.PrintableArea.Location.Y, Single)  '下余白(0.01"単位)

        '印刷幅
        If MenuPaperRatio.Checked Then '用紙比率に合わせる
            w = pageWidth - x - rm
            h = pageHeight - y - bm
        Else
            ' Screen ratio scales by the smaller fit so the whole capture stays inside the
            ' margins. On 827×1169 paper with 39.37 on every side and no offset, a 1920×1080
            ' capture gives rx = 748.26/1920 ≈ 0.39 and ry = 1090.26/1080 ≈ 1.01, so rx wins and
            ' the image prints about 748×421.
            Dim rx, ry As Single
            rx = (pageWidth - x - rm) / wimg.Width
            ry = (pageHeight - y - bm) / wimg.Height
            If rx > ry Then
                w = wimg.Width * ry
                h = wimg.Height * ry
            Else
                w = wimg.Width * rx
                h = wimg.Height * rx
            End If
        End If

        ' The rectangle starts at the left and top margins, and DrawImage scales wimg to fill it.
        Dim printRectangle As RectangleF = New RectangleF(x, y, w, h)
        e.Graphics.DrawImage(wimg, printRectangle)

        ' Only the first page drawn after the preview starts uses the paper size. Any later
        ' PrintPage, such as printing from the preview window, uses the printable area, or the
        ' paper size where the printable area is empty.
        PreviewFlg = False
    End Sub

    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Margin text is written as it stands; the next load truncates it with Int.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim Ret As Integer
        '印刷位置(上)
        Ret = WritePrivateProfileString("PrintOption", "TopM", TopMrg.Text, iniFileName)
        '印刷位置(左)
        Ret = WritePrivateProfileString("PrintOption", "LeftM", LeftMrg.Text, iniFileName)
        '印刷位置(下)
        Ret = WritePrivateProfileString("PrintOption", "BtmM", BtmMrg.Text, iniFileName)
        '印刷位置(右)
        Ret = WritePrivateProfileString("PrintOption", "RightM", RightMrg.Text, iniFileName)
        '印刷向き
        If LandscapeCheck.Checked = True Then
            Ret = WritePrivateProfileString("PrintOption", "PLandscape", "1", iniFileName)
        Else
            Ret = WritePrivateProfileString("PrintOption", "PLandscape", "0", iniFileName)
        End If
        '比率保持
        If RatioCheck.Checked = True Then
            Ret = WritePrivateProfileString("PrintOption", "Sratio", "1", iniFileName)
        Else
            Ret = WritePrivateProfileString("PrintOption", "Sratio", "0", iniFileName)
        End If

        ' ひとまずキャプチャをクリアする
        While Clipboard.ContainsImage = True
            Application.DoEvents()
            Clipboard.Clear()
        End While
    End Sub
End Class
