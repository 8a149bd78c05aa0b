''' <summary>
''' The jobs of WinPrint, through FrmWinP as the program runs it. Needs a display (Xvfb), CUPS-PDF
''' as the default printer, and pdftoppm and xdotool.
''' </summary>
Public Class FrmWinPTests
    ' FrmWinP keeps WinPset.ini beside the running executable, here the NUnit agent's.
    ReadOnly IniPath As String = Path.Combine(Application.StartupPath, "WinPset.ini")

    ''' <summary>
    ''' Runs both before and after every test, so each test starts with no ini and leaves none
    ''' behind; File.Delete does not throw when the file is already missing.
    ''' </summary>
    <SetUp, TearDown> Public Sub RemoveIni()
        File.Delete(IniPath)
    End Sub

    Private Sub WriteIni(ParamArray lines As String())
        ' Every argument becomes one line under a single [PrintOption] header, joined by CRLF; an
        ' empty argument gives a blank line.
        File.WriteAllText(IniPath, "[PrintOption]" & vbCrLf & String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    Private Function Start() As WinPrint.FrmWinP
        Dim f As New WinPrint.FrmWinP
        ' Show, not ShowDialog, returns at once, so the test can work the form while it stays
        ' open.
        f.Show()
        Return f
    End Function

    Private Function Labels(f As WinPrint.FrmWinP) As String
        ' The order is top, left, bottom, right; a form showing margins 12, 5, 20 and 30 gives "12
        ' 5 20 30".
        Return String.Join(" ", f.TopMrg.Text, f.LeftMrg.Text, f.BtmMrg.Text, f.RightMrg.Text)
    End Function

    ' LandscapeCheck, RatioCheck, MenuScreenRatio and MenuPaperRatio.
    Private Function Checks(f As WinPrint.FrmWinP) As Boolean()
        Return {f.LandscapeCheck.Checked, f.RatioCheck.Checked, f.MenuScreenRatio.Checked, f.MenuPaperRatio.Checked}
    End Function

    ' Calls click, which opens a modal dialog, runs action on that dialog (a form of the type
    ' named) once it shows, then closes it; rethrows what action threw.
    Private Sub WhileShown(formType As String, action As Action(Of Form), click As Action)
        ' A Windows Forms timer ticks on the UI thread, which the modal dialog's own message loop
        ' keeps pumping while click blocks; every 300 ms it looks for the dialog.
        Dim t As New Timer With {.Interval = 300}
        ' An exception thrown inside the tick handler would reach the dialog's message loop, not
        ' the test, so it is kept here and rethrown after click returns.
        Dim failure As Exception = Nothing
        AddHandler t.Tick, Sub()
                               For Each shown As Form In Application.OpenForms
                                   If shown.GetType().Name = formType AndAlso shown.Visible Then
                                       ' The timer stops before action runs, so the handler cannot
                                       ' start again while action pumps messages.
                                       t.Stop()
                                       Try
                                           action(shown)
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                       ' Closing the dialog ends its modal loop, which lets click
                                       ' return.
                                       shown.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        click()
        t.Dispose()
        If failure IsNot Nothing Then Throw failure
    End Sub

    <Test> Public Sub StartReadsTheIni()
        ' TopM=12.7 must show as "12", and PLandscape=2 must count as landscape.
        WriteIni("TopM=12.7", "LeftM=5", "BtmM=20", "RightM=30", "PLandscape=2", "Sratio=1")
        Using f = Start()
            Assert.AreEqual("12 5 20 30", Labels(f))
            Assert.AreEqual({True, True, True, False}, Checks(f))
        End Using
    End Sub

    ''' <summary>
    ''' There are two cases, no ini at all and every key present but empty; both must give zero
    ''' margins, portrait and paper ratio.
    ''' </summary>
    <TestCase(False), TestCase(True)> Public Sub StartGivesTheDefaults(emptyKeys As Boolean)
        If emptyKeys Then WriteIni("TopM=", "LeftM=", "BtmM=", "RightM=", "PLandscape=", "Sratio=")
        Using f = Start()
            Assert.AreEqual("0 0 0 0", Labels(f))
            Assert.AreEqual({False, False, False, True}, Checks(f))
        End Using
    End Sub

    <Test> Public Sub EndWritesTheIniAndTheNextStartReadsItBack()
        ' The blank line and the [Other] section with its own TopM check that saving replaces only
        ' the keys of [PrintOption] and keeps the other section.
        WriteIni("TopM=1", "", "[Other]", "TopM=kept")
        Dim f = Start()
        f.TopMrg.Text = "7"
        f.LeftMrg.Text = "8"
        f.BtmMrg.Text = "9"
        f.RightMrg.Text = "10"
        f.LandscapeCheck.Checked = True
        f.MenuScreenRatio.PerformClick()
        ' The End menu must save the ini and dispose the form.
        f.MenuEnd.PerformClick()
        Assert.IsTrue(f.IsDisposed)
        Dim ini = File.ReadAllText(IniPath)
        StringAssert.EndsWith(vbCrLf & "[Other]" & vbCrLf & "TopM=kept" & vbCrLf, ini)
        StringAssert.DoesNotContain("TopM=1" & vbCrLf, ini)
        ' This second start must read back exactly what the first one saved.
        Using again = Start()
            Assert.AreEqual("7 8 9 10", Labels(again))
            Assert.AreEqual({True, True, True, False}, Checks(again))
        End Using
    End Sub

    <Test> Public Sub OutputModeSetsTheCheckAndTheMenu()
        Using f = Start()
            ' The two ratio menus exclude each other: each click sets its own check and clears the
            ' other's.
            f.MenuScreenRatio.PerformClick()
            Assert.AreEqual({False, True, True, False}, Checks(f))
            f.MenuPaperRatio.PerformClick()
            Assert.AreEqual({False, False, False, True}, Checks(f))
        End Using
    End Sub

    <Test> Public Sub PageSetupShowsAndTakesOrientationAndMargins()
        WriteIni("TopM=10", "LeftM=20", "BtmM=30", "RightM=40", "PLandscape=0")
        Using f = Start()
            ' The dialog's page settings are the form's PrintDocument1's; Mono's dialog shows
            ' the margins in millimetres.
            Dim shown As PageSettings = Nothing
            WhileShown("DialogForm", Sub(dialog)
                                         ' A clone keeps the settings as the dialog first showed
                                         ' them, before OK can change them.
                                         shown = CType(f.PrintDocument1.DefaultPageSettings.Clone(), PageSettings)
                                         ' The controls are looked up by Mono's names: the test
                                         ' picks landscape, types a left margin of 20 mm and
                                         ' confirms.
                                         CType(dialog.Controls.Find("radio_landscape", True)(0), RadioButton).Checked = True
                                         dialog.Controls.Find("textbox_left", True)(0).Text = "20"
                                         CType(dialog.Controls.Find("button_ok", True)(0), Button).PerformClick()
                                     End Sub, AddressOf f.MenuPageSetup.PerformClick)
            Assert.IsFalse(shown.Landscape)
            ' Margins take left, right, top and bottom in hundredths of an inch, so 20, 40, 10 and
            ' 30 mm become 20/0.254=78.7→79, 157.5→157, 39.4→39 and 118.1→118.
            Assert.AreEqual(New Margins(79, 157, 39, 118), shown.Margins)
            Assert.IsTrue(f.LandscapeCheck.Checked)
            ' The typed left equals the old one, so the labels stay "10 20 30 40" after going
            ' through hundredths of an inch and back.
            Assert.AreEqual("10 20 30 40", Labels(f))
        End Using
    End Sub

    ' Margins in millimetres, as the labels hold them.
    ReadOnly Margins As String() = {"TopM=15", "LeftM=10", "BtmM=30", "RightM=20"}

    ' Shows a red form over the whole screen, for the capture, while the test runs.
    Private Function RedScreen() As Form
        ' A borderless form placed by hand at the primary screen's bounds makes the whole screen
        ' capture red.
        Dim red As New Form With {.FormBorderStyle = FormBorderStyle.None, .BackColor = Color.Red,
                                  .StartPosition = FormStartPosition.Manual, .Bounds = Screen.PrimaryScreen.Bounds}
        red.Show()
        ' DoEvents lets the red form paint before anything captures the screen.
        Application.DoEvents()
        Return red
    End Function

    ' Checks that picture shows a page with the red capture placed by the layout rules: at the
    ' margins, in the screen's proportions or filling the area inside them.
    Private Sub AssertPage(picture As Bitmap, landscape As Boolean, screenRatio As Boolean, paper As PaperSize)
        ' White paper and the red capture both pass R>200, so this box is the sheet's bounds, as
        ' long as the area around it is darker.
        Dim page = Box(picture, Function(c) c.R > 200)
        Dim red = Box(picture, Function(c) c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80)
        ' Paper sizes are in hundredths of an inch and given as portrait, so landscape swaps width
        ' and height.
        Dim across = If(landscape, paper.Height, paper.Width), down = If(landscape, paper.Width, paper.Height)
        ' Millimetres become hundredths of an inch: 10 mm is 39.37 and 15 mm is 59.06.
        Dim left = 10 / 0.254, top = 15 / 0.254
        Dim w As Single = across - left - 20 / 0.254, h As Single = down - top - 30 / 0.254
        If screenRatio Then
            ' k is the largest scale that fits the screen inside the margins. A 1024x768 screen on
            ' Letter (850x1100) gives w=731.9 and h=922.8, so k=min(0.715, 1.202)=0.715 and h
            ' becomes 548.9.
            Dim k = Math.Min(w / Screen.PrimaryScreen.Bounds.Width, h / Screen.PrimaryScreen.Bounds.Height)
            w = Screen.PrimaryScreen.Bounds.Width * k
            h = Screen.PrimaryScreen.Bounds.Height * k
        End If
        ' Pixels per hundredth of an inch come from the page box's width.
        Dim scale = page.Width / across
        ' The three-pixel slack is turned into hundredths of an inch.
        Dim tolerance = 3 / scale
        Assert.AreEqual(down, page.Height / scale, tolerance, "page height")
        Assert.AreEqual(left, (red.X - page.X) / scale, tolerance, "left")
        Assert.AreEqual(top, (red.Y - page.Y) / scale, tolerance, "top")
        Assert.AreEqual(w, red.Width / scale, tolerance, "width")
        Assert.AreEqual(h, red.Height / scale, tolerance, "height")
    End Sub

    Private Function Box(picture As Bitmap, match As Func(Of Color, Boolean)) As Rectangle
        ' The bounds start inverted, so the first matching pixel sets all four.
        Dim left = picture.Width, top = picture.Height, right = -1, bottom = -1
        For y = 0 To picture.Height - 1
            For x = 0 To picture.Width - 1
                If match(picture.GetPixel(x, y)) Then
                    left = Math.Min(left, x)
                    top = Math.Min(top, y)
                    right = Math.Max(right, x)
                    bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        ' Rectangle's right and bottom are exclusive, hence the +1.
        Return Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
    End Function

    <TestCase(False, True), TestCase(False, False), TestCase(True, False)>
    Public Sub PreviewShowsTheCaptureAtTheMargins(landscape As Boolean, screenRatio As Boolean)
        ' In VB CInt(True) is -1, so negating it writes 1 or 0.
        WriteIni(Margins.Concat({"PLandscape=" & -CInt(landscape), "Sratio=" & -CInt(screenRatio)}).ToArray())
        Using red = RedScreen(), f = Start()
            Dim shot As Bitmap = Nothing
            WhileShown("PrintPreviewDialog", Sub(dialog)
                                                 ' DoEvents lets the preview render the page before
                                                 ' the capture.
                                                 Application.DoEvents()
                                                 ' The capture must be in screen coordinates, so the
                                                 ' control's client area is converted to them.
                                                 Dim area = f.PrintPreviewDialog1.PrintPreviewControl.RectangleToScreen(f.PrintPreviewDialog1.PrintPreviewControl.ClientRectangle)
                                                 shot = New Bitmap(area.Width, area.Height)
                                                 Graphics.FromImage(shot).CopyFromScreen(area.Location, Point.Empty, area.Size)
                                             End Sub, AddressOf f.MenuPrintPreview.PerformClick)
            ' Unlike printing, the preview leaves the form open.
            Assert.IsTrue(f.Visible)
            AssertPage(shot, landscape, screenRatio, f.PrintDocument1.DefaultPageSettings.PaperSize)
        End Using
    End Sub

    <Test> Public Sub PrintPrintsTheCaptureAndEnds()
        ' With no PLandscape or Sratio keys, the defaults apply: portrait and paper ratio, as the
        ' later AssertPage call expects.
        WriteIni(Margins)
        Dim pdfs = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        ' Only a PDF written after this moment counts as this job's output.
        Dim before = Date.Now
        Using red = RedScreen()
            Dim f = Start()
            Dim paper = f.PrintDocument1.DefaultPageSettings.PaperSize
            f.PrintButton.PerformClick()
            Assert.IsTrue(f.IsDisposed)
            ' Printing ends the program after it saves the ini with Sratio=0.
            StringAssert.Contains("Sratio=0", File.ReadAllText(IniPath))
            Dim pdf As FileInfo = Nothing
            ' The PDF is written after the print call returns, so the folder is polled every 500
            ' ms for up to 60 s.
            While pdf Is Nothing AndAlso Date.Now < before.AddSeconds(60)
                Threading.Thread.Sleep(500)
                pdf = New DirectoryInfo(pdfs).GetFiles("*.pdf").FirstOrDefault(Function(p) p.LastWriteTime > before)
            End While
            Assert.IsNotNull(pdf, "no PDF in " & pdfs)
            Dim png = Path.Combine(Path.GetTempPath(), "WinPrintPage")
            ' -singlefile writes the page to png plus ".png" with no page number. At -r 30 a
            ' Letter page is 255 px wide, so the tolerance is 10 hundredths of an inch.
            Process.Start("pdftoppm", "-png -r 30 -singlefile """ & pdf.FullName & """ " & png).WaitForExit()
            Using page As New Bitmap(png & ".png")
                AssertPage(page, False, False, paper)
            End Using
        End Using
    End Sub

    Private Function VisibleWindows() As Integer
        ' xdotool prints one window id per line for each visible window whose name matches
        ' ^WinPrint$.
        Dim xdotool = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ^WinPrint$") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim found = xdotool.StandardOutput.ReadToEnd()
        xdotool.WaitForExit()
        Return found.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    <Test> Public Sub SecondStartEndsAtOnce()
        ' As the start command runs it: under the copy of Mono's runtime named WinPrint.
        Dim runtime = Path.Combine(TestContext.CurrentContext.TestDirectory, "WinPrint")
        ' The runtime copy named WinPrint is given the program's .exe as its argument.
        Using first = Process.Start(runtime, runtime & ".exe")
            Try
                Dim until = Date.Now.AddSeconds(30)
                ' The test waits up to 30 s for the first instance's window to appear.
                While VisibleWindows() = 0 AndAlso Date.Now < until
                    Threading.Thread.Sleep(300)
                End While
                Using second = Process.Start(runtime, runtime & ".exe")
                    Assert.IsTrue(second.WaitForExit(10000), "the second start still runs")
                End Using
                Assert.IsFalse(first.HasExited)
                ' The first instance must keep running with exactly one visible window.
                Assert.AreEqual(1, VisibleWindows())
            Finally
                ' Killing the first instance in Finally means it never outlives the test, even
                ' when an assertion fails.
                first.Kill()
            End Try
        End Using
    End Sub
End Class
