' Runs the search window as the program does, on files written into the folder given as the first
' argument (Form2 reads it from the command line): xvfb-run -a mono tests.exe "$(mktemp -d)"
Imports System.Reflection
Imports search_listview
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer

Module Tests
    ''' <summary>
    ''' Index 1 is the first argument after the program's own path, so the tests need the folder
    ''' argument to run at all.
    ''' </summary>
    ReadOnly Folder As String = Environment.GetCommandLineArgs()(1)
    ''' <summary>
    ''' A fresh name on each run, so the record written by the fake opener cannot be left over from
    ''' an earlier run; its "-bin" sibling holds the script.
    ''' </summary>
    ReadOnly Opened As String = Path.Combine(Path.GetTempPath(), "opened-" & Guid.NewGuid().ToString())

    Function Main() As Integer
        WriteFiles()
        Dim passed = 0, failed = 0
        ' All tests share the one folder written by WriteFiles, so a test that adds files must
        ' remove them before the next one runs in this order.
        Dim all As Action() = {AddressOf Start, AddressOf SearchTextDirectory, AddressOf PdfPassReadsPageOneAndListsEachPathOnce,
            AddressOf SearchTextSubdirectories, AddressOf SearchTextShowsUnreadableFilesAndGoesOn, AddressOf SearchFilesDirectory, AddressOf SearchFilesSubdirectories,
            AddressOf DoubleClickOpensFile, AddressOf DoubleClickWithNothingSelectedShowsError, AddressOf RightClickShowsShellMenu,
            AddressOf ReadPdfFileGivesPages, AddressOf ReadPdfFileWithNoTextOrNoFile, AddressOf ExtractIcon1MatchesSearchText}
        For Each test In all
            ' A failing test is only counted and reported, so the remaining tests still run.
            Try
                test()
                passed += 1
                Console.WriteLine("ok   " & test.Method.Name)
            Catch ex As Exception
                failed += 1
                Console.WriteLine("FAIL " & test.Method.Name & ": " & ex.Message)
            End Try
        Next
        Console.WriteLine($"{passed} passed, {failed} failed")
        ' A nonzero exit code lets a shell script see that at least one test failed.
        Return If(failed = 0, 0, 1)
    End Function

    Sub WriteFiles()
        ' The capitalised "Banana" here and "BANANA" in sub/deep.txt expect the text search to
        ' ignore case.
        File.WriteAllText(P("fruit.txt"), "Banana split")
        File.WriteAllText(P("other.txt"), "2020")
        WritePdf("menu.pdf", "Banana bread")
        WritePdf("banana.pdf", "banana")
        ' "banana" appears only on pages 2 and 4, which ReadPdfFileGivesPages and the first-page
        ' check both rely on.
        WritePdf("pages.pdf", "apple", "banana", "plum", "banana")
        ' kiwinest sits only under sub, so it stays unlisted in both file-search modes.
        Directory.CreateDirectory(P("sub", "kiwinest"))
        File.WriteAllText(P("sub", "deep.txt"), "BANANA")
        WritePdf(Path.Combine("sub", "deep.pdf"), "banana")
        File.WriteAllText(P("kiwi.txt"), "")
        ' A file named kiwi with no extension, which the file search must not list.
        File.WriteAllText(P("kiwi"), "")
        File.WriteAllText(P("sub", "kiwi2.txt"), "")
        ' kiwidir holds exactly two files, the count that SearchFilesDirectory expects in the
        ' folder's row.
        Directory.CreateDirectory(P("kiwidir"))
        File.WriteAllText(P("kiwidir", "a.txt"), "")
        File.WriteAllText(P("kiwidir", "b.txt"), "")
        ' The file opener that Process.Start finds first on PATH: it writes down the path it is given.
        Dim bin = Directory.CreateDirectory(Opened & "-bin").FullName
        ' The stub passes the path wrapped in quotes, so $1 is the whole path even with spaces,
        ' and the script writes it to the Opened file.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > '" & Opened & "'" & vbLf)
        ' Waiting for chmod makes the script executable before any test can reach it.
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        ' Prepending puts this script ahead of any real xdg-open on PATH.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    ' Pages of text; the title (raw text in the file) is the file's name without extension.
    Sub WritePdf(name As String, ParamArray pages As String())
        Dim builder As New PdfDocumentBuilder()
        ' Only the last part of a name like sub/deep.pdf is used, so banana.pdf gets the title
        ' "banana", which also matches the search text.
        builder.DocumentInformation.Title = Path.GetFileNameWithoutExtension(name)
        Dim font = builder.AddStandard14Font(Standard14Font.Helvetica)
        For Each page In pages
            ' One page per string, so pages.pdf has pages 1 to 4 in the order given.
            builder.AddPage(PageSize.A4).AddText(page, 12, New PdfPoint(25, 700), font)
        Next
        File.WriteAllBytes(P(name), builder.Build())
    End Sub

    Function P(ParamArray parts As String()) As String
        ' For example, P("sub", "deep.txt") gives Folder/sub/deep.txt.
        Return Path.Combine({Folder}.Concat(parts).ToArray())
    End Function

    Sub Check(condition As Boolean, message As String)
        If Not condition Then Throw New Exception(message)
    End Sub

    Function Find(Of T As Control)(form As Form, name As String) As T
        ' Searches nested controls too; when no control has the name, indexing the empty result
        ' throws, and the test fails.
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    Function Shown() As Form2
        ' A new window for each test keeps one test's list and settings out of the next.
        Dim form As New Form2()
        form.Show()
        Return form
    End Function

    ' Runs action while a timer closes every other form (the modal message boxes); gives how many it closed.
    Function Dismissing(form As Form, action As Action) As Integer
        Dim closed = 0
        ' A Forms timer ticks on the UI message loop, which a modal dialog keeps running, so it
        ' fires while action is still blocked in that dialog.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' The snapshot taken by ToList is needed because closing a
                                       ' form changes Application.OpenForms during the loop.
                                       For Each other In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                           other.Close()
                                           closed += 1
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function

    ' Types text, picks the option and clicks the button; gives the listed texts.
    Function Search(form As Form2, button As String, text As String, subdirectories As Boolean, Optional messages As Integer = 1) As List(Of String)
        Find(Of TextBox)(form, "TextBox1").Text = text
        Find(Of RadioButton)(form, If(subdirectories, "RadioButton2", "RadioButton1")).Checked = True
        ' Each click is expected to raise exactly messages modal forms, default one; any other
        ' count fails the test.
        Check(Dismissing(form, Sub() Find(Of Button)(form, button).PerformClick()) = messages, "not " & messages & " messages")
        Return Listed(form)
    End Function

    Function Listed(form As Form2) As List(Of String)
        ' Only each item's Text, the first column, is compared.
        Return Find(Of ListView)(form, "ListView1").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
    End Function

    Sub CheckListed(items As List(Of String), expected As String(), notExpected As String())
        For Each name In expected
            Check(items.Contains(name), name & " not listed in " & String.Join(", ", items))
        Next
        For Each name In notExpected
            Check(Not items.Contains(name), name & " listed")
        Next
    End Sub

    Sub Start()
        ' The program starts through My.MyApplication, whose OnCreateMainForm names the window.
        Dim app = Activator.CreateInstance(GetType(Form2).Assembly.GetType("search_listview.My.MyApplication"))
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Using form = DirectCast(app.GetType().GetProperty("MainForm", flags).GetValue(app), Form2)
            form.Show()
            ' The window's title must be the folder given on the command line.
            Check(form.Text = Folder, "title " & form.Text)
            Check(Find(Of RadioButton)(form, "RadioButton1").Checked, "Directory not checked")
            Check(form.ActiveControl Is Find(Of TextBox)(form, "TextBox1"), "cursor not in the search box")
        End Using
    End Sub

    Sub SearchTextDirectory()
        Using form = Shown()
            CheckListed(Search(form, "Button1", "banana", False), {P("fruit.txt"), P("menu.pdf")},
                        {P("other.txt"), P("sub", "deep.txt"), P("sub", "deep.pdf")})
        End Using
    End Sub

    Sub PdfPassReadsPageOneAndListsEachPathOnce()
        Using form = Shown()
            Dim items = Search(form, "Button1", "banana", False)
            ' banana.pdf matches both in its page text and in its raw title, yet it must appear
            ' only once.
            Check(items.FindAll(Function(i) i = P("banana.pdf")).Count = 1, "banana.pdf, found by both passes, not listed once")
            ' pages.pdf has "banana" only on pages 2 and 4, so reading only the first page must
            ' not list it.
            Check(Not items.Contains(P("pages.pdf")), "pages.pdf listed for a page after the first")
        End Using
    End Sub

    Sub SearchTextSubdirectories()
        Using form = Shown()
            CheckListed(Search(form, "Button1", "banana", True), {P("sub", "deep.pdf"), P("sub", "deep.txt"), P("fruit.txt"), P("menu.pdf")},
                        {P("other.txt"), P("pages.pdf")})
        End Using
    End Sub

    ' A PDF that cannot be read is shown and passed over; a file that cannot be read shows a message.
    Sub SearchTextShowsUnreadableFilesAndGoesOn()
        File.WriteAllText(P("broken.pdf"), "not a PDF")
        Try
            Using form = Shown()
                ' Two messages: one for broken.pdf and the one every search shows.
                Dim items = Search(form, "Button1", "banana", False, 2)
                CheckListed(items, {P("fruit.txt"), P("menu.pdf")}, {})
                Check(items.FindAll(Function(i) i = P("banana.pdf")).Count = 1, "banana.pdf not listed once")
                CheckListed(Search(form, "Button1", "banana", True, 2), {P("sub", "deep.pdf"), P("sub", "deep.txt")}, {})
                ' A link to a file since removed.
                Diagnostics.Process.Start("ln", "-s " & P("gone") & " " & P("sub", "gone.txt")).WaitForExit()
                ' The dangling link adds a third message, for the unreadable gone.txt.
                Search(form, "Button1", "banana", True, 3)
            End Using
        Finally
            ' Removing both files keeps them out of the later searches.
            File.Delete(P("broken.pdf"))
            File.Delete(P("sub", "gone.txt"))
        End Try
    End Sub

    Sub SearchFilesDirectory()
        Using form = Shown()
            ' Folders are listed by bare name rather than full path.
            CheckListed(Search(form, "Button2", "kiwi", False), {P("kiwi.txt"), "kiwidir"}, {P("kiwi"), P("sub", "kiwi2.txt"), "kiwinest"})
            Dim folderItem = Find(Of ListView)(form, "ListView1").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "kiwidir")
            ' The third column of a folder's row holds its file count, 2 for a.txt and b.txt.
            Check(folderItem.SubItems(2).Text = "2", "kiwidir counted " & folderItem.SubItems(2).Text & " files")
        End Using
    End Sub

    Sub SearchFilesSubdirectories()
        Using form = Shown()
            CheckListed(Search(form, "Button2", "kiwi", True), {P("kiwi.txt"), P("sub", "kiwi2.txt"), "kiwidir"}, {P("kiwi"), "kiwinest"})
        End Using
    End Sub

    ' Selects the listed item whose text is given (none when Nothing) and raises the mouse event on the list.
    Sub Mouse(form As Form2, item As String, handler As String, button As MouseButtons)
        Dim list = Find(Of ListView)(form, "ListView1")
        For Each listed As ListViewItem In list.Items
            ' Leaves exactly that item selected, or none when item is Nothing.
            listed.Selected = listed.Text = item
        Next
        ' The protected On* method is invoked by reflection to raise the event without real mouse
        ' input: one click at (5, 5), wheel delta 0.
        list.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, {New MouseEventArgs(button, 1, 5, 5, 0)})
    End Sub

    Function OpenedPath() As String
        ' The opener runs as a separate process, so this polls for up to 50 × 100 ms, 5 seconds,
        ' and gives Nothing if no path was written.
        For wait = 1 To 50
            If File.Exists(Opened) Then Return File.ReadAllText(Opened).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Sub DoubleClickOpensFile()
        ' Deleting the old record keeps a path from an earlier test from passing this one.
        File.Delete(Opened)
        Using form = Shown()
            Search(form, "Button2", "kiwi", False)
            Mouse(form, P("kiwi.txt"), "OnMouseDoubleClick", MouseButtons.Left)
            Check(OpenedPath() = P("kiwi.txt"), "opened " & OpenedPath())
        End Using
    End Sub

    Sub DoubleClickWithNothingSelectedShowsError()
        Using form = Shown()
            Search(form, "Button2", "kiwi", False)
            ' With nothing selected, exactly one message box is expected.
            Check(Dismissing(form, Sub() Mouse(form, Nothing, "OnMouseDoubleClick", MouseButtons.Left)) = 1, "no error message")
        End Using
    End Sub

    Sub RightClickShowsShellMenu()
        File.Delete(Opened)
        Using form = Shown()
            Search(form, "Button2", "kiwi", False)
            Mouse(form, P("kiwi.txt"), "OnMouseUp", MouseButtons.Right)
            ' Mono keeps a weak reference to every tool strip in this list; the menu is the one shown.
            Dim strips = DirectCast(GetType(ToolStripManager).GetField("toolstrips", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), List(Of WeakReference))
            ' Single fails if no menu, or more than one, is visible.
            Dim menu = strips.Select(Function(strip) strip.Target).OfType(Of ContextMenuStrip)().Single(Function(m) m.Visible)
            ' The stub's only item, Open.
            menu.Items(0).PerformClick()
            Check(OpenedPath() = P("kiwi.txt"), "menu opened " & OpenedPath())
        End Using
    End Sub

    Sub ReadPdfFileGivesPages()
        Using form = Shown()
            ' ReadPdfFile must give the 1-based numbers of the pages holding the text, 2 and 4 for
            ' pages.pdf.
            Check(form.ReadPdfFile(P("pages.pdf"), "banana").SequenceEqual({2, 4}), "wrong pages")
        End Using
    End Sub

    Sub ReadPdfFileWithNoTextOrNoFile()
        Using form = Shown()
            ' An empty search text must give no pages, not every page.
            Check(form.ReadPdfFile(P("pages.pdf"), "").Count = 0, "pages for an empty text")
            Check(form.ReadPdfFile(P("missing.pdf"), "banana").Count = 0, "pages for a missing file")
        End Using
    End Sub

    Sub ExtractIcon1MatchesSearchText()
        Using form = Shown()
            Find(Of TextBox)(form, "TextBox1").Text = "banana"
            ' Called directly, this lists bare file names, whereas Button1's search lists full
            ' paths.
            form.ExtractIcon_1()
            CheckListed(Listed(form), {"fruit.txt"}, {"other.txt"})
        End Using
    End Sub
End Module
