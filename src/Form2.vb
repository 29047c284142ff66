' Searches the folder named by the first command-line argument for entries whose content or name
' contains the text in TextBox1, and lists each hit in ListView1 with its small shell icon.
' Button1_Click runs content searches over the top folder or the whole tree, as RadioButton1
' selects, and reads PDFs through iTextSharp's text extraction as well as raw file text.
' Button2_Click runs name searches and then adds matching subfolders. A hit is usually listed by
' getting a handle through GetInfoFromShell, cloning the icon into ImageList1 under a key and
' adding the item with that key. Most methods read the start folder again from the command line.
Imports System.Runtime.InteropServices
Imports System.IO
Imports iTextSharp.text.pdf
Imports iTextSharp.text.pdf.parser
Imports System.Drawing

''' <summary>
''' Shared state lives in the designer controls. TextBox1 holds the search text, ImageList1 holds
''' cloned shell icons, mostly keyed by full path, and ListView1 holds the hits. Most searches list
''' hits by full path, and the double-click and right-click handlers turn the item text back into a
''' path.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' Runs a content search. With RadioButton1 checked it looks only at files directly in the
    ''' start folder. Otherwise it walks every subfolder, first extracting page 1 of each PDF and
    ''' then scanning the raw text of every file. The list layout is set after the search, so the
    ''' results appear in a single Details column.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        Dim startFolder As String
        startFolder = Nothing
        ' Element 0 is the program path, so element 1 is the first real argument. Example: app.exe
        ' "C:\Docs" gives startFolder = "C:\Docs".
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        If RadioButton1.Checked = True Then
            Label2.Visible = True
            Label2.Text = "Searching..."
            ' Refresh paints the label at once; the search that follows runs on the UI thread, so
            ' without it the label may not show until the search is over.
            Label2.Refresh()

            ' SearchTextInDirectory clears the list itself, so hits from an earlier search are
            ' gone before new ones are added.
            SearchTextInDirectory()
            ListView1.View = View.Details
            ListView1.HeaderStyle = ColumnHeaderStyle.None
            ListView1.FullRowSelect = True
            ' A width of -2 asks the list view to size the column to its header; for the last
            ' column this stretches it over the remaining width of the control.
            ListView1.Columns.Add("", -2)
            Label2.Visible = False
        Else
            Label2.Visible = True
            Label2.Text = "Searching..."
            Label2.Refresh()

            ' SearchPdfsInSubdirectories clears the list, fills it with PDF hits and then runs
            ' RemoveDuplicates on them.
            SearchPdfsInSubdirectories()
            ListView1.View = View.Details
            ListView1.HeaderStyle = ColumnHeaderStyle.None
            ListView1.FullRowSelect = True
            ListView1.Columns.Add("", -2)
            ' filetextall appends without clearing, so the list ends with the PDF hits followed by
            ' every file whose raw text matches; its own hits are not passed through
            ' RemoveDuplicates.
            filetextall(startFolder)

            Label2.Visible = False
        End If
        ' The closing message appears after either branch, also when a search method stopped early
        ' and showed its own error.
        MsgBox("End of search. Thank you")
    End Sub

    ''' <summary>
    ''' Adds each file directly in dir whose text contains TextBox1's text, without entering
    ''' subfolders. Case is ignored by lower-casing both sides, so "Invoice" matches a file holding
    ''' "INVOICE 12". ReadAllText decodes every file as text, binary ones included. There is no Try,
    ''' so a file that cannot be read ends the loop and the exception goes to the caller.
    ''' </summary>
    Private Sub FileFindertext(ByVal dir As String)


        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Dim shfi As NativeMethods.SHFILEINFO
        shfi = New NativeMethods.SHFILEINFO()
        Dim li As Icon
        Dim foldFiles As String() = Directory.GetFiles(dir)
        For Each foldFile As String In foldFiles



            If File.ReadAllText(foldFile).ToLower.Contains(TextBox1.Text.ToLower) Then
                ' DoEvents lets the window repaint and handle input between hits during a long
                ' folder scan.
                Application.DoEvents()
                ListView1.SmallImageList = ImageList1
                ListView1.LargeImageList = ImageList1

                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                ' GetInfoFromShell returns the shell's small icon handle for the path;
                ' Icon.FromHandle only wraps that handle, so Clone makes an Icon that keeps its
                ' own copy of the image.
                shfi = NativeMethods.GetInfoFromShell(foldFile.ToString)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(foldFile.ToString)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)

                ' Images are keyed by full path. A path already in ImageList1 reuses its image
                ' through the key; otherwise the cloned icon is stored under the path first, so
                ' the new item can refer to it.
                If (ImageList1.Images.ContainsKey(foldFile.ToString)) Then
                    ListView1.Items.Add(foldFile.ToString, foldFile.ToString)

                Else

                    If (li IsNot Nothing) Then
                        ImageList1.Images.Add(foldFile.ToString(), li)
                        ListView1.Items.Add(foldFile.ToString, foldFile.ToString)
                    Else
                        ' Without an image key the item is listed with text only.
                        ListView1.Items.Add(foldFile.ToString)
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Content search of the start folder's top level, in two passes. FindInFiles matches the raw
    ''' text of every file, ignoring case. The second pass opens each top-level PDF with iTextSharp
    ''' and tests the text extracted from page 1, which can find text that a raw scan of the file
    ''' does not show. RemoveDuplicates then merges a file found by both passes.
    ''' </summary>
    Private Sub SearchTextInDirectory()
        Try

            ListView1.Items.Clear()
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If

            Const WHAT As String = "*.pdf"
            ' With no command-line argument startFolder is Nothing, so GetFiles throws
            ' ArgumentNullException and the outer Catch shows it before any file is read.
            Dim PDFfiles As String() = System.IO.Directory.GetFiles(startFolder, WHAT, SearchOption.TopDirectoryOnly)
            Dim pagecounter As Integer = 1
            Dim shfi As NativeMethods.SHFILEINFO
            shfi = New NativeMethods.SHFILEINFO()
            Dim li As Icon
            ' FindInFiles returns the full paths of top-level files containing the text; True
            ' makes the match ignore case.
            Dim results As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.FindInFiles(startFolder, TextBox1.Text, True, FileIO.SearchOption.SearchTopLevelOnly)

            For Each result As String In results
                Application.DoEvents()
                ListView1.SmallImageList = ImageList1
                ListView1.LargeImageList = ImageList1

                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(result.ToString)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                ' Dispose calls DestroyIcon on the shell's handle. The clone made just before
                ' keeps the image, so freeing the handle here leaves li usable.
                shfi.Dispose()
                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(result.ToString)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                shfi.Dispose()
                If (ImageList1.Images.ContainsKey(result.ToString)) Then
                    ListView1.Items.Add(result.ToString, result.ToString)

                Else

                    If (li IsNot Nothing) Then
                        ImageList1.Images.Add(result.ToString(), li)
                        ListView1.Items.Add(result.ToString, result.ToString)
                    Else
                        ListView1.Items.Add(result.ToString)
                    End If

                End If

            Next

            For Each f As String In PDFfiles
                Try

                Dim reader As New PdfReader(f.ToString())
                ' unethicalreading is a Shared field of PdfReader, so once set here it stays set
                ' for every reader opened later in the process, including those in the other
                ' search methods.
                PdfReader.unethicalreading = True
                Dim strategy As ITextExtractionStrategy = New SimpleTextExtractionStrategy()
                Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pagecounter, strategy)
                ' Closing right after extraction is enough, since only currentText is used from
                ' here on.
                reader.Close()
                ' Both sides are lower-cased, so "Tax" also matches "TAX RETURN".
                If currentText.ToLower.Contains(TextBox1.Text.ToLower) Then
                    'get and display icons from selected file types
                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(f.ToString())
                    ' A hit is listed only when the shell returns an icon handle; a matching PDF
                    ' whose hIcon is zero is left out.
                    If shfi.hIcon <> IntPtr.Zero Then
                        'Load the icons to the Image list
                        ListView1.LargeImageList = ImageList1
                        ListView1.SmallImageList = ImageList1
                        ' SmallIcon is set for each hit; Button1_Click switches the view to
                        ' Details once the search returns.
                        ListView1.View = View.SmallIcon
                        Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                        shfi.Dispose()
                        ' Puts the form back in its normal state, neither minimized nor maximized,
                        ' on each hit.
                        WindowState = FormWindowState.Normal
                        ' The image is keyed by the full path, the same string used as the item's
                        ' text and image key on the next line.
                        ImageList1.Images.Add(f.ToString(), fileIcontmp.Clone())
                        ListView1.Items.Add(f.ToString(), f.ToString())

                    End If
                End If

                Catch ex As Exception
                    ' An unreadable PDF is shown and passed over; the search goes on with the next.
                    MsgBox(ex.Message)
                End Try

            Next
            ' A file can be listed by both passes, for example a PDF whose raw bytes also contain
            ' the text; RemoveDuplicates keeps its first entry.
            RemoveDuplicates()
        Catch ex As Exception

            ' Any other exception, such as a denied folder, ends the whole search here and is
            ' shown.
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Always searches every file under the command-line folder, subfolders included, whatever is
    ''' passed in fol. An error, such as a missing folder or a file that cannot be read, ends it
    ''' and is shown.
    ''' </summary>
    Private Sub filetextall(ByVal fol As String)
        Try

        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Dim shfi As NativeMethods.SHFILEINFO
        shfi = New NativeMethods.SHFILEINFO()
        ' When Button1_Click passes Nothing because there is no command-line argument, this
        ' FileInfo constructor throws ArgumentNullException and the Catch shows it.
        Dim di As New IO.FileInfo(fol)
        Dim li As Icon
        ' AllDirectories lists every file under the start folder up front, so a subfolder that
        ' cannot be listed throws before any file is read.
        Dim allFiles As String() = System.IO.Directory.GetFiles(startFolder, "*.*", IO.SearchOption.AllDirectories)
        For Each f As String In allFiles


            ' The same lower-casing as in FileFindertext makes the match ignore case.
            If File.ReadAllText(f.ToString).ToLower.Contains(TextBox1.Text.ToLower) Then
                Application.DoEvents()
                ListView1.SmallImageList = ImageList1
                ListView1.LargeImageList = ImageList1

                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(f.ToString)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                ' Each shell handle is destroyed right after cloning; the clone in li keeps the
                ' image.
                shfi.Dispose()
                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(f.ToString)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                shfi.Dispose()
                ' Keys are full paths, so a file already given an image in this session reuses it,
                ' for example when the same file was a PDF hit earlier in the search.
                If (ImageList1.Images.ContainsKey(f.ToString)) Then
                    ListView1.Items.Add(f.ToString, f.ToString)

                Else

                    If (li IsNot Nothing) Then
                        ImageList1.Images.Add(f.ToString(), li)
                        ListView1.Items.Add(f.ToString, f.ToString)
                    Else
                        ListView1.Items.Add(f.ToString)
                    End If

                End If
            End If

        Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same single-folder content search as FileFindertext, but wrapped in BeginUpdate and
    ''' EndUpdate so the list does not repaint for each added item. It has its own Catch that shows
    ''' any error instead of passing it on.
    ''' </summary>
    Sub FileFinder(ByVal dir As String)

        Try
            ListView1.BeginUpdate()
            Dim li As Icon
            Dim shfi As NativeMethods.SHFILEINFO
            shfi = New NativeMethods.SHFILEINFO()

            ListView1.LargeImageList = ImageList1
            ListView1.SmallImageList = ImageList1
            ListView1.View = View.SmallIcon
            Dim foldFiles As String() = Directory.GetFiles(dir)
            For Each foldfile As String In foldFiles

                If File.ReadAllText(foldfile.ToString).ToLower.Contains(TextBox1.Text.ToLower) Then


                    ' The layout switches from SmallIcon to a single Details column as soon as a
                    ' match is found.
                    ListView1.View = View.Details
                    ListView1.HeaderStyle = ColumnHeaderStyle.None
                    ListView1.FullRowSelect = True
                    ListView1.Columns.Add("", -2)

                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(foldfile.ToString)
                    li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(foldfile.ToString)
                    li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                    If (ImageList1.Images.ContainsKey(foldfile.ToString)) Then
                        ListView1.Items.Add(foldfile.ToString, foldfile.ToString)

                    Else


                        If (li IsNot Nothing) Then


                            ImageList1.Images.Add(foldfile.ToString(), li)


                            ListView1.Items.Add(foldfile.ToString, foldfile.ToString)
                        Else
                            ListView1.Items.Add(foldfile.ToString)
                        End If

                    End If
                End If
            Next 'listview

            ' EndUpdate lets the list repaint with all the items added during the loop.
            ListView1.EndUpdate()
        Catch ex As Exception


            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The PDF half of the subfolder search. Every *.pdf under the start folder is opened with
    ''' iTextSharp, and the text of page 1 is tested, ignoring case. Hits are listed with their
    ''' shell icon keyed by full path, and RemoveDuplicates runs before Button1_Click adds the
    ''' raw-text hits.
    ''' </summary>
    Private Sub SearchPdfsInSubdirectories()
        Try


            ListView1.Items.Clear()
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If

            Const WHAT As String = "*.pdf"


            ' GetFiles with AllDirectories gathers the whole tree first; a folder that cannot be
            ' listed throws here, and the outer Catch ends the search with nothing listed.
            Dim PDFfiles As String() = System.IO.Directory.GetFiles(startFolder, WHAT, SearchOption.AllDirectories)
            ' As in SearchTextInDirectory, only page 1 of each PDF is searched.
            Dim pagecounter As Integer = 1
            For Each f As String In PDFfiles
                Try

                Dim reader As New PdfReader(f.ToString())
                ' This is the same Shared flag as in SearchTextInDirectory; setting it again to
                ' the same value changes nothing.
                PdfReader.unethicalreading = True
                Dim strategy As ITextExtractionStrategy = New SimpleTextExtractionStrategy()
                Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pagecounter, strategy)
                reader.Close()
                If currentText.ToLower.Contains(TextBox1.Text.ToLower) Then
                    ImageList1.ColorDepth = ColorDepth.Depth32Bit

                    Dim shfi As NativeMethods.SHFILEINFO
                    shfi = New NativeMethods.SHFILEINFO()
                    shfi = NativeMethods.GetInfoFromShell(f.ToString())
                    ' As in SearchTextInDirectory, a PDF is listed only when the shell returns a
                    ' nonzero icon handle.
                    If shfi.hIcon <> IntPtr.Zero Then
                        'Load the icons to the Image list
                        ListView1.LargeImageList = ImageList1
                        ListView1.SmallImageList = ImageList1
                        ListView1.View = View.SmallIcon
                        Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                        shfi.Dispose()
                        WindowState = FormWindowState.Normal
                        ImageList1.Images.Add(f.ToString(), fileIcontmp.Clone())
                        ListView1.Items.Add(f.ToString(), f.ToString())

                    End If
                End If

                Catch ex As Exception
                    ' As in SearchTextInDirectory, an unreadable PDF is shown and passed over.
                    MsgBox(ex.Message)
                End Try
            Next

            RemoveDuplicates()
        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Visits SourcePath and each subfolder in turn, reading the PDFs. Every exception ends up in
    ''' the Catch at the end, including the DirectoryNotFoundException thrown for a missing folder,
    ''' and is shown.
    ''' </summary>
    Sub SearchPdfsRecursively(ByVal SourcePath As String)
        Try
            ' DoEvents at each call lets the window respond while the tree is walked.
            Application.DoEvents()

            Dim SourceInfo As New DirectoryInfo(SourcePath)

            If SourceInfo.Exists Then


                'check to see if the source directory exists
                'Get an array of directories in the source directory, loop thru them
                Dim SourceDirInfo As DirectoryInfo
                ' Each subfolder is fully processed by its own recursive call before this folder's
                ' files are read.
                For Each SourceDirInfo In SourceInfo.GetDirectories

                    'for each sub-directory in the source directory, make a recursive call to the method itself
                    'and pass in the path of each sub-directory
                    SearchPdfsRecursively(SourceDirInfo.FullName)

                    'Get an array of files in the source directory, loop thru them
                Next
                Dim SourceFileInfo As FileInfo

                ' GetFiles here also uses AllDirectories, so a PDF is read by the call for its own
                ' folder and again by each ancestor's call. For example, root\a\b\x.pdf is read
                ' three times, by the calls for b, a and root.
                For Each SourceFileInfo In SourceInfo.GetFiles("*.pdf", SearchOption.AllDirectories)
                    Dim pagecounter As Integer = 1

                    Dim reader As New PdfReader(SourceFileInfo.FullName)
                    Dim strategy As ITextExtractionStrategy = New SimpleTextExtractionStrategy()
                    ' Only page 1 is extracted; pagecounter is not advanced before the loop below.
                    Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pagecounter, strategy)
                    Dim shfi As NativeMethods.SHFILEINFO
                    shfi = New NativeMethods.SHFILEINFO()

                    shfi = NativeMethods.GetInfoFromShell(SourceFileInfo.FullName)
                    ' The body runs at most once, since Exit While ends it on the first pass
                    ' whatever the test gives.
                    While pagecounter <= reader.NumberOfPages

                        ImageList1.ColorDepth = ColorDepth.Depth32Bit

                        ' This first test matches case. Its hit is listed with the full path as
                        ' its text and the file name as its image key.
                        If currentText.Contains(TextBox1.Text) Then


                            shfi = NativeMethods.GetInfoFromShell(SourceFileInfo.FullName)


                            If shfi.hIcon <> IntPtr.Zero Then
                                'Load the icons to the Image list
                                ListView1.LargeImageList = ImageList1
                                ListView1.SmallImageList = ImageList1

                                Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                                WindowState = FormWindowState.Normal
                                ImageList1.Images.Add(SourceFileInfo.Name, fileIcontmp.Clone())
                                ListView1.Items.Add(SourceFileInfo.FullName, SourceFileInfo.Name)

                            End If
                            ' Return leaves only this call. The remaining files of this folder and
                            ' its RemoveDuplicates are skipped, while the calling level goes on
                            ' with its next subfolder. It is reached when a match was found but
                            ' the list is still empty, which means no icon handle came back.
                            If ListView1.Items.Count = 0 Then
                                Return
                            End If
                        End If
                        Exit While
                    End While


                    ' The second test ignores case, so a hit with matching case is listed twice
                    ' with the same text; for example, "Tax" on a page reading "Tax" adds two
                    ' items. RemoveDuplicates below removes the later copy.
                    If currentText.ToLower.Contains(TextBox1.Text.ToLower) Then


                        ImageList1.ColorDepth = ColorDepth.Depth32Bit
                        shfi = NativeMethods.GetInfoFromShell(SourceFileInfo.FullName)


                        If shfi.hIcon <> IntPtr.Zero Then
                            'Load the icons to the Image list
                            ListView1.LargeImageList = ImageList1
                            ListView1.SmallImageList = ImageList1
                            ListView1.View = View.SmallIcon
                            Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                            WindowState = FormWindowState.Normal
                            ImageList1.Images.Add(SourceFileInfo.FullName, fileIcontmp.Clone())
                            ListView1.Items.Add(SourceFileInfo.FullName, SourceFileInfo.FullName)

                        End If
                    End If



                Next

                ' Deduplication runs at every level of the recursion, which also collapses the
                ' repeat entries from files read by several levels.
                RemoveDuplicates()

            Else

                Throw New DirectoryNotFoundException("Source directory does not exist: " + _
                                                     SourceInfo.FullName)

            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For each file directly in the start folder, tests the text extracted from page 1 and then
    ''' the raw file text, both matching case. A match adds the path, and a miss hands over to
    ''' GetFiles1.
    ''' </summary>
    Private Sub SearchFileText()
        ' On Error Resume Next makes a failing statement continue at the next statement instead of
        ' ending the method, for example when PdfReader is given a file that is not a PDF.
        On Error Resume Next

        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If

        Dim pagecounter As Integer = 1
        Dim di As New IO.DirectoryInfo(startFolder)
        Dim searchText As String = TextBox1.Text
        Dim aryFi As IO.FileInfo() = di.GetFiles
        For Each fi As IO.FileInfo In aryFi

            Dim reader As New PdfReader(fi.FullName)
            Dim strategy As ITextExtractionStrategy = New SimpleTextExtractionStrategy()
            Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pagecounter, strategy)
            If currentText.Contains(searchText) Then

                ListView1.Items.Add(fi.FullName)

            Else
                ' GetFiles1 clears the list and rescans the whole tree each time a file misses, so
                ' entries added earlier in this loop are replaced by that rescan.
                GetFiles1(startFolder)
            End If
        Next
        'check on same search text
        Dim files2 As IO.FileInfo() = di.GetFiles
        ' The second pass walks the same file list again and tests the raw text, so a non-PDF file
        ' can still be listed here.
        For Each fi As IO.FileInfo In files2
            If System.IO.File.ReadAllText(fi.FullName).Contains(TextBox1.Text) Then

                ListView1.Items.Add(fi.FullName)
            Else
                GetFiles1(startFolder)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Runs a name search. With RadioButton1 checked, only the start folder's own files whose names
    ''' contain the text are listed; otherwise files in all subfolders are listed. FindFolders then
    ''' appends the top-level folders whose names match.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click


        ListView1.Items.Clear()
        If RadioButton1.Checked = True Then
            Label2.Visible = True
            Label2.Text = "Searching..."
            Label2.Refresh()

            ' ExtractAssociatedIconEx acts only while RadioButton1 is checked, which this branch
            ' ensures.
            ExtractAssociatedIconEx() 'directory

            ListView1.Refresh()
            ListView1.View = View.Details
            ListView1.HeaderStyle = ColumnHeaderStyle.None
            ListView1.FullRowSelect = True
            ListView1.Columns.Add("", -2)
            Label2.Visible = False

        Else
            Label2.Visible = True
            Label2.Text = "Searching..."
            Label2.Refresh()

            ' ExtractAssociatedIconEx1 searches all subfolders whichever option is set.
            ExtractAssociatedIconEx1() 'directory and subdirectories

            ListView1.View = View.Details
            ListView1.HeaderStyle = ColumnHeaderStyle.None
            ListView1.FullRowSelect = True
            ListView1.Columns.Add("", -2)
            Label2.Visible = False

        End If

        ListView1.View = View.Details
        ListView1.HeaderStyle = ColumnHeaderStyle.None
        ListView1.FullRowSelect = True
        ListView1.Columns.Add("", -2)
        ' FindFolders runs after either branch and adds to the same list without clearing it.
        FindFolders()
        MsgBox("End of search. Thank you")
    End Sub

    ''' <summary>
    ''' Sets up the form. It wraps ListView1 in a panel so the list gets an inner margin, shows the
    ''' start folder in the title bar, and selects the top-folder option and the search box. The
    ''' empty Catch means a failure here leaves the form open with whatever setup had been done.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If
            ' Create a new borderless panel where you can move the listView inside it
            Dim pnl = New Panel()

            ' Copy ListView setting which may differ from the panel default ones
            pnl.BackColor = ListView1.BackColor
            pnl.Location = ListView1.Location
            pnl.Size = ListView1.Size
            ' The padding leaves 10 pixels on the left and right and 3 at the top between the
            ' panel border and the docked list.
            pnl.Padding = New Padding(10, 3, 10, 0)

            ' Copy ListView border style
            pnl.BorderStyle = ListView1.BorderStyle

            ' Set the new border style on listView
            ListView1.BorderStyle = BorderStyle.None

            ' Set panel as ListView parent
            ListView1.Parent = pnl
            ' Dock Fill makes the list follow the panel's size minus its padding.
            ListView1.Dock = DockStyle.Fill
            ' Adding the panel to the form is what puts the list back on screen, since ListView1
            ' now belongs to the panel.
            Controls.Add(pnl)

            WindowState = FormWindowState.Normal
            ' With no command-line argument the title is left empty.
            Me.Text = startFolder
            ' The top-folder option is the default for both buttons.
            RadioButton1.Checked = True
            TextBox1.Select()
            WindowState = FormWindowState.Normal
            TextBox1.Select()
            Me.Text = startFolder
            RadioButton1.Checked = True
            Label2.Visible = False
            ListView1.ShowItemToolTips = True
        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Name search over every file under the start folder, using the pattern "**" + text + "*".
    ''' Searching "rep" gives "**rep*", which matches report.txt and prep.doc. Files without an
    ''' extension are skipped.
    ''' </summary>
    Private Sub GetFiles(ByVal folder As String, invariantCultureIgnoreCase As StringComparison)
        Try
            'declare an instance of DirectoryInfo by passing the folder path value to the object argument
            'It represents our folder

            Dim shfi As NativeMethods.SHFILEINFO
            shfi = New NativeMethods.SHFILEINFO()
            Dim li As Icon
            Dim dirInfo1 As System.IO.DirectoryInfo
            ListView1.Items.Clear()
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If

            ListView1.View = View.List
            dirInfo1 = New DirectoryInfo(startFolder)
            'Loop through directory information with a file extension
            'which is matching the search text
            Dim filei As IO.FileInfo
            ' An empty search box gives "***", which matches every file.
            For Each filei In dirInfo1.GetFiles("**" + TextBox1.Text + "*", SearchOption.AllDirectories)

                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(filei.FullName)


                ' A file with no extension, such as README, is passed over.
                If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                    li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)

                    If (ImageList1.Images.ContainsKey(filei.FullName)) Then
                        ListView1.Items.Add(filei.FullName, filei.FullName)

                    Else

                        If (li IsNot Nothing) Then
                            ImageList1.Images.Add(filei.FullName(), li)
                            ListView1.Items.Add(filei.FullName, filei.FullName)
                        Else
                            ListView1.Items.Add(Space(filei.FullName))
                        End If

                    End If
                End If
            Next

            ListView1.EndUpdate()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the list and lists every file under the start folder whose raw text contains
    ''' TextBox1's text, matching case. Errors are written to the console only, so a failed run
    ''' shows no message and leaves the list as far as it got.
    ''' </summary>
    Private Sub GetFiles1(ByVal folder As String)
        Try

            ListView1.Items.Clear()
            Dim shfi As NativeMethods.SHFILEINFO
            shfi = New NativeMethods.SHFILEINFO()
            Dim li As Icon
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If
            Dim startFolderInfo As IO.DirectoryInfo = New System.IO.DirectoryInfo(startFolder)
            ListView1.View = View.List

            Dim searchText As String = TextBox1.Text
            'Loop through directory information with a file extension
            'which is matching the search text

            Dim filesInfo1 As IO.FileInfo
            ' "*" with AllDirectories returns the whole tree at once; a subfolder that cannot be
            ' listed throws before the loop starts.
            For Each filesInfo1 In startFolderInfo.GetFiles("*", SearchOption.AllDirectories)
                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(filesInfo1.FullName)
                ' ReadAllText loads each whole file into memory; String.Contains is an ordinal,
                ' case-sensitive test.
                If System.IO.File.ReadAllText(filesInfo1.FullName).Contains(searchText) Then
                    ListView1.SmallImageList = ImageList1
                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(filesInfo1.FullName)


                    li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)

                    If (ImageList1.Images.ContainsKey(filesInfo1.FullName)) Then
                        ListView1.Items.Add(filesInfo1.FullName, filesInfo1.FullName)

                    Else


                        If (li IsNot Nothing) Then


                            ImageList1.Images.Add(filesInfo1.FullName(), li)

                            ListView1.Items.Add(filesInfo1.FullName, filesInfo1.FullName)
                        Else
                            ListView1.Items.Add(filesInfo1.FullName)
                        End If
                    End If


                    ' DoEvents runs only after a hit, so a long run of non-matching files gives
                    ' the window no chance to repaint.
                    Application.DoEvents()

                End If

            Next

        Catch ex As Exception
            Console.WriteLine(ex.Message)

        End Try

    End Sub


    ''' <summary>
    ''' Returns the 1-based numbers of the pages whose extracted text contains searchText, matching
    ''' case. Example: a hit on pages 2 and 5 of a six-page file gives {2, 5}.
    ''' </summary>
    Public Function ReadPdfFile(ByVal fileName As String,
                              ByVal searchText As String) As List(Of Integer)
        Dim result As List(Of Integer) = New List(Of Integer)()

        ' A missing file skips the reader and returns the empty list.
        If File.Exists(fileName) Then
            Dim reader As New PdfReader(fileName)
            Try
            For pageNumber As Integer = 1 To reader.NumberOfPages
                Dim strategy As ITextExtractionStrategy = New SimpleTextExtractionStrategy()
                Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pageNumber, strategy)

                ' The empty-text check comes first, so an empty or Nothing searchText matches no
                ' page rather than every page.
                If Not String.IsNullOrEmpty(searchText) AndAlso currentText.Contains(searchText) Then
                    result.Add(pageNumber)
                End If
            Next
            Finally
            ' The reader is closed also when an exception stops the extraction part-way through.
            reader.Close()
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Lists PDFs from the start folder whose page 1 contains TextBox1's text, ignoring case under
    ''' the current culture. opt picks the depth through CInt: "0" is SearchOption.TopDirectoryOnly
    ''' and "1" is AllDirectories. A non-numeric value throws InvalidCastException, which this
    ''' method does not catch.
    ''' </summary>
    Private Sub SearchPdfs(opt As String)
        Dim startFolder As String
        startFolder = Nothing
        ListView1.View = View.List
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Dim fol As New IO.DirectoryInfo(startFolder)

        Dim arfii As IO.FileInfo() = fol.GetFiles("*", CInt(opt))

        For Each fii As IO.FileInfo In arfii
            ' The extension test is case-sensitive, so report.pdf is read and REPORT.PDF is
            ' skipped.
            If fii.Extension = ".pdf" Then
                If File.Exists(fii.FullName) Then
                    Dim reader As New PdfReader(fii.FullName)

                    ' Exit For at the end of the body stops after page 1, hit or miss.
                    For pageNumber As Integer = 1 To reader.NumberOfPages
                        ImageList1.ColorDepth = ColorDepth.Depth32Bit 'ImageList1 ColorDepth at 32bit        
                        Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pageNumber, New SimpleTextExtractionStrategy)

                        If currentText.IndexOf(TextBox1.Text, System.StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                            Dim shfi1 As NativeMethods.SHFILEINFO
                            shfi1 = New NativeMethods.SHFILEINFO()
                            shfi1 = NativeMethods.GetInfoFromShell(fii.FullName)
                            If shfi1.hIcon <> IntPtr.Zero Then
                                'Load the icons to the Image list
                                ListView1.LargeImageList = ImageList1
                                ListView1.SmallImageList = ImageList1

                                Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi1.hIcon).Clone(), Icon)
                                WindowState = FormWindowState.Normal
                                ' The image is stored under the file name, and the next line shows
                                ' the full path as item text while referring to that name as its
                                ' image key.
                                ImageList1.Images.Add(fii.Name, fileIcontmp.Clone())
                                ListView1.Items.Add(fii.FullName, fii.Name)

                            End If
                            ' Return ends the whole scan when a match left the list empty, which
                            ' happens when the shell gave no icon and nothing had been listed
                            ' earlier.
                            If ListView1.Items.Count = 0 Then
                                Return
                            End If
                        End If

                        Exit For
                    Next

                    reader.Close()


                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Lists the start folder's own files whose raw text contains the search text, ignoring case.
    ''' Unlike the other searches, the item text is the bare file name, such as a.txt. Double-click
    ''' and right-click turn it back into a full path by joining it to the start folder. The image
    ''' stays keyed by full path.
    ''' </summary>
    Public Sub ExtractIcon_1()
        Dim shfi As NativeMethods.SHFILEINFO
        shfi = New NativeMethods.SHFILEINFO()
        Dim li As Icon
        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Dim dirInfo As New System.IO.DirectoryInfo(startFolder)
        ListView1.View = View.SmallIcon

        Dim searchText As String = TextBox1.Text
        For Each fi As IO.FileInfo In dirInfo.GetFiles
            ImageList1.ColorDepth = ColorDepth.Depth32Bit
            shfi = NativeMethods.GetInfoFromShell(fi.FullName)

            ' IndexOf with CurrentCultureIgnoreCase returns 0 or more on a hit and -1 on a miss;
            ' an empty search text gives 0 and so matches every file.
            If System.IO.File.ReadAllText(fi.FullName).IndexOf(searchText, 0, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                ListView1.SmallImageList = ImageList1
                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(fi.FullName)
                li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)

                If (ImageList1.Images.ContainsKey(fi.FullName)) Then
                    ListView1.Items.Add(fi.Name, fi.FullName)

                Else


                    If (li IsNot Nothing) Then
                        ImageList1.Images.Add(fi.FullName(), li)
                        ListView1.Items.Add(fi.Name, fi.FullName)
                    Else

                        ListView1.Items.Add(fi.Name)
                    End If


                End If


                Application.DoEvents()

            End If

        Next
        ListView1.EndUpdate()


    End Sub

    ''' <summary>
    ''' Name search over every file under the start folder, listing each match by full path with its
    ''' shell icon. Both branches of the RadioButton1 test run the same code with
    ''' SearchOption.AllDirectories, so the option has no effect here. Errors are shown and end the
    ''' search.
    ''' </summary>
    Public Sub ExtractAssociatedIconEx1()
        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Try
            If RadioButton1.Checked = True Then


                ListView1.Items.Clear()
                ListView1.LargeImageList = ImageList1
                ListView1.SmallImageList = ImageList1
                ListView1.View = View.List


                Dim dirInfo1 As System.IO.DirectoryInfo
                Dim filei As IO.FileInfo
                Dim li As Icon
                Dim shfi As NativeMethods.SHFILEINFO
                shfi = New NativeMethods.SHFILEINFO()
                ' The pattern "*" + text + "*" matches names that contain the text anywhere,
                ' extension included: "log" matches app.log and logbook.txt. An empty box gives
                ' "**", which lists every file.
                dirInfo1 = New DirectoryInfo(startFolder)
                'Loop through directory information with a file extension
                'which is matching the search text
                For Each filei In dirInfo1.GetFiles("*" + TextBox1.Text + "*", SearchOption.AllDirectories)

                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(filei.FullName)


                    ' Files without an extension are not listed.
                    If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                        li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                        ImageList1.ColorDepth = ColorDepth.Depth32Bit
                        shfi = NativeMethods.GetInfoFromShell(filei.FullName)
                        If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                            li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)


                            If (ImageList1.Images.ContainsKey(filei.Name)) Then
                                ListView1.Items.Add(filei.FullName, filei.FullName)

                            Else

                                If (li IsNot Nothing) Then
                                    ImageList1.Images.Add(filei.FullName(), li)
                                    ListView1.Items.Add(filei.FullName, filei.FullName)
                                Else
                                    ListView1.Items.Add(filei.FullName)
                                End If

                            End If
                        End If

                    End If
                Next
            Else

                ListView1.Items.Clear()
                ListView1.LargeImageList = ImageList1
                ListView1.SmallImageList = ImageList1
                ListView1.View = View.List


                Dim dirInfo1 As System.IO.DirectoryInfo
                Dim filei As IO.FileInfo
                Dim li As Icon
                Dim shfi As NativeMethods.SHFILEINFO
                shfi = New NativeMethods.SHFILEINFO()
                dirInfo1 = New DirectoryInfo(startFolder)
                'Loop through directory information with a file extension
                'which is matching the search text
                For Each filei In dirInfo1.GetFiles("*" + TextBox1.Text + "*", SearchOption.AllDirectories)

                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(filei.FullName)


                    If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                        li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                        ImageList1.ColorDepth = ColorDepth.Depth32Bit
                        shfi = NativeMethods.GetInfoFromShell(filei.FullName)
                        If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                            li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)


                            If (ImageList1.Images.ContainsKey(filei.Name)) Then
                                ListView1.Items.Add(filei.FullName, filei.FullName)

                            Else

                                If (li IsNot Nothing) Then
                                    ImageList1.Images.Add(filei.FullName(), li)
                                    ListView1.Items.Add(filei.FullName, filei.FullName)
                                Else
                                    ListView1.Items.Add(filei.FullName)
                                End If

                            End If
                        End If

                    End If
                Next
            End If



        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Top-level counterpart of ExtractAssociatedIconEx1: it lists files directly in the start
    ''' folder whose names contain the search text. It does nothing when RadioButton1 is unchecked,
    ''' so callers depend on that option being set.
    ''' </summary>
    Public Sub ExtractAssociatedIconEx()
        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Try
            If RadioButton1.Checked = True Then
                ListView1.Items.Clear()
                ListView1.LargeImageList = ImageList1
                ListView1.SmallImageList = ImageList1
                ListView1.View = View.List

                Dim dirInfo1 As System.IO.DirectoryInfo
                Dim filei As IO.FileInfo
                Dim li As Icon
                Dim shfi As NativeMethods.SHFILEINFO
                shfi = New NativeMethods.SHFILEINFO()
                ' With no command-line argument, the DirectoryInfo constructor throws
                ' ArgumentNullException and the Catch shows it.
                dirInfo1 = New DirectoryInfo(startFolder)

                'Loop through directory information with a file extension
                'which is matching the search text
                For Each filei In dirInfo1.GetFiles("*" + TextBox1.Text + "*", SearchOption.TopDirectoryOnly)

                    ImageList1.ColorDepth = ColorDepth.Depth32Bit
                    shfi = NativeMethods.GetInfoFromShell(filei.FullName)
                    ' A name without an extension is not listed.
                    If (Not (String.IsNullOrEmpty(filei.Extension))) Then

                        li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                        ImageList1.ColorDepth = ColorDepth.Depth32Bit
                        shfi = NativeMethods.GetInfoFromShell(filei.FullName)
                        If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                            li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)


                            If (ImageList1.Images.ContainsKey(filei.Name)) Then
                                ListView1.Items.Add(filei.FullName, filei.FullName)

                            Else

                                If (li IsNot Nothing) Then
                                    ImageList1.Images.Add(filei.FullName(), li)
                                    ListView1.Items.Add(filei.FullName, filei.FullName)
                                Else
                                    ListView1.Items.Add(filei.FullName)
                                End If

                            End If
                        End If

                    End If
                Next

            End If


        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Appends the start folder's direct subfolders whose names contain the search text. Each item
    ''' carries the bare folder name, an empty second column and the count of files directly inside
    ''' that folder. Its image is added to ImageList1 by position rather than by key, and ImageIndex
    ''' points at that newly added last entry.
    ''' </summary>
    Private Sub FindFolders()
        Try
        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If


        'Declare an instance of DirectoryInfo class represents the folder path store by string variable
        Dim di As New DirectoryInfo(startFolder)
        Dim dict As New Dictionary(Of String, Integer)
        ' EnumerateDirectories yields folders one by one, so an error on a later folder still
        ' leaves the earlier ones listed when the Catch runs.
        For Each diri As DirectoryInfo In di.EnumerateDirectories("*" + TextBox1.Text + "*", SearchOption.TopDirectoryOnly)
            Dim img As Image
            Dim lvItem As ListViewItem
            lvItem = New ListViewItem(diri.Name)
            lvItem.SubItems.Add("")
            ' The count covers only files directly in the folder, not in its subfolders; a folder
            ' that cannot be read throws here and ends the loop.
            lvItem.SubItems.Add(Directory.GetFiles(diri.FullName).Count().ToString())
            ListView1.Items.Add(lvItem)
            img = NativeMethods1.GetShellIcon(diri.FullName)
            ImageList1.Images.Add(img)
            ' Count - 1 is the index of the image just added; for example, 5 images give index 4.
            lvItem.ImageIndex = ImageList1.Images.Count - 1
        Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same name search as the other GetFiles overload, but its Catch takes only
    ''' UnauthorizedAccessException and shows nothing. Any other exception goes on to the caller,
    ''' such as the ArgumentNullException raised when no folder was given on the command line.
    ''' </summary>
    Public Sub GetFiles(strpath As String, ByRef lstfiles As List(Of String))
        Try
            Dim dirInfo1 As System.IO.DirectoryInfo

            Dim filei As IO.FileInfo

            Dim shfi As NativeMethods.SHFILEINFO

            shfi = New NativeMethods.SHFILEINFO()

            Dim li As Icon

            ListView1.Items.Clear()
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If

            ListView1.View = View.List

            dirInfo1 = New DirectoryInfo(startFolder)

            'Loop through directory information with a file extension
            'which is matching the search text
            For Each filei In dirInfo1.GetFiles("**" + TextBox1.Text + "*", SearchOption.AllDirectories)

                ImageList1.ColorDepth = ColorDepth.Depth32Bit
                shfi = NativeMethods.GetInfoFromShell(filei.FullName)


                If (Not (String.IsNullOrEmpty(filei.Extension))) Then
                    li = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)

                    If (ImageList1.Images.ContainsKey(filei.FullName)) Then
                        ListView1.Items.Add(filei.FullName, filei.FullName)

                    Else

                        If (li IsNot Nothing) Then
                            ImageList1.Images.Add(filei.FullName(), li)
                            ListView1.Items.Add(filei.FullName, filei.FullName)
                        Else
                            ListView1.Items.Add(filei.FullName)
                        End If

                    End If
                End If

            Next

        Catch ex As UnauthorizedAccessException

        End Try

    End Sub

    ''' <summary>
    ''' Opens the selected entry through Process.Start, which hands the path to the shell so it
    ''' opens with its associated program.
    ''' </summary>
    Private Sub ListView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDoubleClick
        Try

            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If
            ' With nothing selected, SelectedItems(0) throws ArgumentOutOfRangeException, and the
            ' Catch shows it.
            Dim fileName = ListView1.SelectedItems(0).Text
            ' Path.Combine returns its second argument unchanged when that argument is rooted. An
            ' item holding a full path opens as is, for example "C:\Docs" + "C:\Docs\a.txt" gives
            ' "C:\Docs\a.txt". An item holding only a name, such as a folder added by FindFolders,
            ' is joined to the start folder.
            Process.Start(Path.Combine(startFolder, fileName))

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every file directly in the start folder with its shell icon, without any search text.
    ''' The argument is read by index, so with no command-line argument the array access throws
    ''' IndexOutOfRangeException, and the Catch shows it.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs)

        Try


            For Each thefile_s As IO.FileInfo In New DirectoryInfo(Environment.GetCommandLineArgs()(1)).GetFiles
                'Declare instance of SHFILEINFO used to retrieve file information
                Dim shfi As NativeMethods.SHFILEINFO
                shfi = New NativeMethods.SHFILEINFO()
                shfi = NativeMethods.GetInfoFromShell(thefile_s.FullName)
                If shfi.hIcon <> IntPtr.Zero Then
                    'Load the icons to the Image list
                    Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
                    ImageList1.Images.Add(thefile_s.FullName, fileIcontmp.Clone())
                    ListView1.Items.Add(thefile_s.FullName, fileIcontmp.Clone())
                End If
                ' Dispose runs for every file after the clone, freeing the shell's handle.
                shfi.Dispose()
            Next

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Variant of the first pass of SearchTextInDirectory: top-level files whose text contains the
    ''' search text, ignoring case, are listed by path without icons. It has no Try, so a missing
    ''' folder argument makes FindInFiles throw to the caller.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs)
        ListView1.Items.Clear()

        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Dim results As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.FindInFiles(startFolder, TextBox1.Text, True, FileIO.SearchOption.SearchTopLevelOnly)
        For Each result As String In results
            ListView1.Items.Add(result)
        Next
    End Sub

    ''' <summary>
    ''' Tries every file directly in the start folder as a PDF and tests each page, ignoring case
    ''' under the current culture. Unlike SearchPdfs(opt) it does not stop at page 1, so a file
    ''' matching on three pages is listed three times with three images. On Error Resume Next lets a
    ''' file that is not a PDF fail without ending the scan.
    ''' </summary>
    Private Sub SearchPdfs()
        On Error Resume Next
        Dim startFolder As String
        startFolder = Nothing
        If Environment.GetCommandLineArgs().Length > 1 Then
            startFolder = Environment.GetCommandLineArgs()(1)
        End If
        Dim fol As New IO.DirectoryInfo(startFolder)
        Dim arfii As IO.FileInfo() = fol.GetFiles("*.*")

        For Each fii As IO.FileInfo In arfii

            If File.Exists(fii.FullName) Then
                Dim reader As New PdfReader(fii.FullName)

                For pageNumber As Integer = 1 To reader.NumberOfPages
                    ImageList1.ColorDepth = ColorDepth.Depth32Bit 'ImageList1 ColorDepth at 32bit        
                    Dim currentText As String = PdfTextExtractor.GetTextFromPage(reader, pageNumber, New SimpleTextExtractionStrategy)
                    Dim Text As String = TextBox1.Text
                    If Text.IndexOf("string", 0, System.StringComparison.CurrentCultureIgnoreCase) = 1 Then
                        MsgBox(Text)
                    End If


                    If currentText.IndexOf(TextBox1.Text, 0, StringComparison.CurrentCultureIgnoreCase) >= 0 Then

                        Dim shfi1 As NativeMethods.SHFILEINFO
                        shfi1 = New NativeMethods.SHFILEINFO()
                        shfi1 = NativeMethods.GetInfoFromShell(fii.FullName)
                        If shfi1.hIcon <> IntPtr.Zero Then
                            'Load the icons to the Image list
                            ListView1.LargeImageList = ImageList1
                            ListView1.SmallImageList = ImageList1
                            ListView1.View = View.SmallIcon
                            Dim fileIcontmp As Icon = DirectCast(Icon.FromHandle(shfi1.hIcon).Clone(), Icon)
                            WindowState = FormWindowState.Normal
                            ImageList1.Images.Add(fii.FullName, fileIcontmp.Clone())
                            ListView1.Items.Add(fii.FullName, fii.FullName)

                        End If

                    End If
                Next


                reader.Close()

            End If


        Next

    End Sub

    ''' <summary>
    ''' On a right-click with a selection, builds a FileInfo for the selected entry, joined to the
    ''' start folder in the same way as in the double-click handler. It passes the FileInfo in a
    ''' one-element array to ShellContextMenu.ShowContextMenu.
    ''' </summary>
    Private Sub ListView1_MouseUp(sender As Object, e As MouseEventArgs) Handles ListView1.MouseUp
        If e.Button = MouseButtons.Right AndAlso ListView1.SelectedItems.Count > 0 Then
            Dim startFolder As String
            startFolder = Nothing
            If Environment.GetCommandLineArgs().Length > 1 Then
                startFolder = Environment.GetCommandLineArgs()(1)
            End If
            Dim fileName = ListView1.SelectedItems(0).Text
            ' ShowFileMenu If file is selected
            Dim ctxMenu As New ShellTestApp.ShellContextMenu
            Dim arrFI(0) As System.IO.FileInfo
            ' There is no Try here, so with no start folder Path.Combine throws
            ' ArgumentNullException out of the event handler.
            arrFI(0) = New System.IO.FileInfo(Path.Combine(startFolder, fileName))
            ' PointToScreen(0, 0) is the screen position of the top-left corner of the form's
            ' client area, not of the mouse.
            ctxMenu.ShowContextMenu(arrFI, Me.PointToScreen(New Point(0, 0)))
        End If
    End Sub


    Private Sub Button3_Click_1(sender As Object, e As EventArgs)
        Try


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the first item with each text and removes every later item whose text is equal, as
    ''' compared by =. For n items this takes up to n(n-1)/2 comparisons.
    ''' </summary>
    Private Sub RemoveDuplicates()
        ' Loop through and compare each item in the ListView to the next item in the collection.
        ' Start at zero to get the first item in the Items collection.
        Dim i As Integer
        Dim ix As Integer

        With Me.ListView1
            Dim itemText As String
            ' Count is read again on every pass because removals shorten the list; i starts at 0,
            ' the default value of an Integer.
            Do While i <= .Items.Count - 2
                itemText = .Items(i).Text
                ix = i + 1
                Do While ix <= .Items.Count - 1
                    ' Worked example with texts A, B, A, C, B: pass i=0 removes index 2, leaving
                    ' A, B, C, B; pass i=1 removes index 3, leaving A, B, C.
                    If .Items(ix).Text = itemText Then

                        .Items.RemoveAt(ix)
                    Else
                        ' ix moves on only when nothing was removed, because RemoveAt shifts the
                        ' next item into position ix.
                        ix += 1
                    End If
                Loop
                i += 1
            Loop
        End With
    End Sub


    ''' <summary>
    ''' Wraps the shell32 call that returns a file's icon and type name, plus the user32 DestroyIcon
    ''' call that frees the handle it hands back.
    ''' </summary>
    Friend Class NativeMethods
        ''' <summary>
        ''' SHGFI_ICON asks for an icon handle in hIcon, SHGFI_SMALLICON makes it the small size,
        ''' and SHGFI_TYPENAME fills szTypeName; GetInfoFromShell combines these three.
        ''' </summary>
        Private Const SHGFI_ICON As UInt32 = &H100
        Private Const SHGFI_DISPLAYNAME As UInt32 = &H200
        Private Const SHGFI_TYPENAME As UInt32 = &H400
        Private Const SHGFI_LARGEICON As UInt32 = &H0
        Private Const SHGFI_SMALLICON As UInt32 = &H1
        ''' <summary>
        ''' The field order, the 260- and 80-character buffers and CharSet.Auto follow the native
        ''' SHFILEINFO structure, which SHGetFileInfo fills in place.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto, Pack:=1)> _
        Public Structure SHFILEINFO
            Implements IDisposable
            ''' <summary>
            ''' After GetInfoFromShell the caller owns this handle; Dispose frees it.
            ''' </summary>
            Public hIcon As IntPtr

            Public iIcon As Integer

            Public dwAttributes As UInteger

            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
            Public szDisplayName As String

            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
            Public szTypeName As String

            ' IDisposable
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Since this is a Structure, every copy carries the same handle, so disposing any
                ' copy frees the icon that all copies point to. Clone the Icon before calling
                ' this.
                DestroyIcon(hIcon)
            End Sub
        End Structure
        <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function SHGetFileInfo(pszPath As String, dwFileAttributes As UInteger, ByRef psfi As SHFILEINFO, cbFileInfo As Integer, uFlags As UInteger) As IntPtr
        End Function
        ''' <summary>
        ''' Returns the filled structure by value. hIcon starts at IntPtr.Zero, so it stays zero
        ''' when the shell gives no icon, which is what the hIcon checks in the search methods test.
        ''' </summary>
        Public Shared Function GetInfoFromShell(FileName As String) As SHFILEINFO
            Dim shfi = New SHFILEINFO With {
                .hIcon = IntPtr.Zero
            }

            ' Marshal.SizeOf passes the native size of the structure as cbFileInfo, and ByRef lets
            ' the shell write into shfi.
            SHGetFileInfo(FileName, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_TYPENAME Or SHGFI_SMALLICON)
            Return shfi
        End Function
        ''' <summary>
        ''' Frees an icon handle; Dispose is the only caller in this class.
        ''' </summary>
        <DllImport("user32.dll")>
        Private Shared Function DestroyIcon(hIcon As IntPtr) As IntPtr
        End Function
    End Class

End Class
