' Backs the drawing window's File, Edit, Insert and Help menus with a single model whose ICommand
' properties lazily wrap private handlers that act on the shared AppState.DrawingBoard. File
' commands keep the current package path in FileName. New, Open and Exit first go through
' PromptSaveFileAndContinue, which may save before continuing. The Office export renders every
' page to temporary JPEG files and hands the list to Word or PowerPoint through interop; the .exe
' case goes on to pack a show file with a hidden command shell. The only instance is created and
' returned through Current.
Imports Evdenex.DrawingInterface
Imports SmartStudio.WPFComponent.Commands
Imports System.Windows
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports Win32 = Microsoft.Win32
Imports SmartStudio.WPFComponent.FavoriteClasses


''' <summary>
''' Construction goes only through Current, so every command and the FileName field below belong to
''' one shared instance.
''' </summary>
Public Class DrawingWindowModel
    Inherits ObservableBase


#Region "Drawing paper commonds"
    ''' <summary>
    ''' Used by the native save and open dialogs as DefaultExt and inside the filter, which
    ''' String.Format turns into "File(*.donv)|*.donv".
    ''' </summary>
    Public Const FileExtName As String = ".donv"
    ''' <summary>
    ''' Path of the package tied to the board. Empty means there is no target yet, so File_Save asks
    ''' for one. A successful FileOpen or File_Save sets it, File_New clears it, and File_SaveAs
    ''' leaves it unchanged.
    ''' </summary>
    Dim FileName As String = String.Empty

    ''' <summary>
    ''' Open File
    ''' </summary>
    Public Sub FileOpen(ByVal strFileName As String)
        ' File_Open passes an empty name when its dialog is cancelled; that returns here before
        ' anything on the board changes.
        If strFileName.Length = 0 Then
            Exit Sub
        End If
        Try
            ' The previous unpack folder is removed first. Any error is swallowed, so a locked or
            ' missing folder cannot stop the open.
            Try
                If AppState.DrawingBoard.LanuchPath <> String.Empty Then
                    If System.IO.Directory.Exists(AppState.DrawingBoard.LanuchPath) Then
                        System.IO.Directory.Delete(AppState.DrawingBoard.LanuchPath, True)
                    End If
                End If
            Catch
            End Try
            ' Each open gets a fresh folder named by a new GUID under the package location. The
            ' new path is assigned before FileOpenPackage runs, so it stays set even if that call
            ' throws.
            AppState.DrawingBoard.LanuchPath = IO.Path.Combine(UserSettings.GetInstance().GetPackageLocation(), Guid.NewGuid.ToString)
            AppState.DrawingBoard.FileOpenPackage(strFileName)
            ' FileName changes only after FileOpenPackage returns. On failure the catch shows the
            ' localized message and the earlier name is kept.
            FileName = strFileName
        Catch ex As Exception
            System.Windows.MessageBox.Show(Application.Current.Resources("fileOpenFailed").ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the user picks Cancel. Yes saves and No discards, and both return
    ''' True. While AppState.IsRunning is True no question is asked and the result is True.
    ''' File_Open, File_New and ExitApp stop when the result is False.
    ''' </summary>
    Private Function PromptSaveFileAndContinue() As Boolean
        Dim blnCanContinue As Boolean = True
        If AppState.IsRunning = False Then
            ' The last argument makes Yes the default button. The text comes from the
            ' PromptSaveQuestion resource and the caption from FileSaveAnsweredNo.
            Select Case System.Windows.MessageBox.Show(Application.Current.Resources("PromptSaveQuestion").ToString, Application.Current.Resources("FileSaveAnsweredNo").ToString, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)
                Case MessageBoxResult.Yes
                    ' The result stays True even if the save dialog inside File_Save is cancelled
                    ' or the save fails, so the caller still continues.
                    File_Save()
                Case MessageBoxResult.No
                Case MessageBoxResult.Cancel
                    blnCanContinue = False
            End Select
        End If

        Return blnCanContinue
    End Function

    ''' <summary>
    ''' Close File
    ''' </summary>
    Private Sub File_Close()
        ' Only asks about saving. The returned flag is not used, and nothing else on the board
        ' changes here.
        PromptSaveFileAndContinue()
    End Sub

    ''' <summary>
    ''' Save File
    ''' </summary>
    Private Sub File_Save()
        Dim FilePath As String = String.Empty
        ' With no known file name the user is asked for one. Otherwise the save goes straight to
        ' FileName without a dialog.
        If FileName.Length = 0 Then
            Dim saveFileDlg As Win32.SaveFileDialog = New Win32.SaveFileDialog()
            saveFileDlg.AddExtension = True
            saveFileDlg.DefaultExt = FileExtName
            saveFileDlg.Filter = String.Format("File(*{0})|*{0}", FileExtName)
            saveFileDlg.RestoreDirectory = True

            ' The current page is locked through the keyboard host before the modal dialog opens;
            ' the same call comes before every save and export dialog in this class.
            BoardController.KeyBoardHost.GetCurrent().LockDrawingBoardPage(AppState.ActiveDrawingWindow)
            ' ShowDialog returns a nullable Boolean, so comparing with True treats both False and
            ' Nothing as no choice, which leaves FilePath empty.
            If saveFileDlg.ShowDialog(AppState.MainPanelView) = True Then
                FilePath = saveFileDlg.FileName
            End If
        Else
            FilePath = FileName
        End If

        ' An empty path here means the dialog was cancelled, and nothing is written.
        If FilePath.Length > 0 Then
            Try
                AppState.DrawingBoard.FileSavePackage(FilePath)
                ' The path is stored only after FileSavePackage succeeds. A failed first save
                ' therefore leaves FileName empty, and the next save asks again.
                FileName = FilePath
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, Application.Current.Resources("fileSaveFailed").ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Save File As...
    ''' </summary>
    Private Sub File_SaveAs()
        ' Unlike File_Save, this dialog sets no filter or default extension. The chosen path is
        ' not stored in FileName, so a later File_Save still writes to the earlier file.
        Dim FilePath As String = String.Empty
        Dim saveAsFileDlg As Win32.SaveFileDialog = New Win32.SaveFileDialog()

        BoardController.KeyBoardHost.GetCurrent().LockDrawingBoardPage(AppState.ActiveDrawingWindow)
        If saveAsFileDlg.ShowDialog(AppState.MainPanelView) = True Then
            FilePath = saveAsFileDlg.FileName
        End If

        If FilePath.Length > 0 Then
            ' FileSaveAs receives the path exactly as returned by the dialog.
            AppState.DrawingBoard.FileSaveAs(FilePath)
        End If
    End Sub

    ''' <summary>
    ''' Open File
    ''' </summary>
    Private Sub File_Open()

        ' Cancel in the save prompt stops here, before the open dialog appears.
        If (PromptSaveFileAndContinue() = False) Then
            Exit Sub
        End If
        Dim FilePath As String = String.Empty
        Dim OpenFileDlg As Win32.OpenFileDialog = New Win32.OpenFileDialog()
        OpenFileDlg.DefaultExt = FileExtName
        OpenFileDlg.Filter = String.Format("File(*{0})|*{0}", FileExtName)
        OpenFileDlg.RestoreDirectory = True

        If OpenFileDlg.ShowDialog(AppState.MainPanelView) = True Then
            FilePath = OpenFileDlg.FileName
        End If

        ' Called even when the dialog was cancelled; FileOpen returns at once on the empty path.
        FileOpen(FilePath)
    End Sub

    ''' <summary>
    ''' New File
    ''' </summary>
    Private Sub File_New()
        If (PromptSaveFileAndContinue() = False) Then
            Exit Sub
        End If

        ' FileName is cleared after FileNew so the next File_Save opens the save dialog instead of
        ' overwriting the previous file.
        AppState.DrawingBoard.FileNew()
        FileName = String.Empty
    End Sub

    ''' <summary>
    ''' Renders every page to a JPEG in a private temp folder, then builds a Word or PowerPoint file
    ''' from those images. The extension of the chosen path decides which one. The temp folder is
    ''' removed afterwards.
    ''' </summary>
    Private Sub File_SaveAsOfficeDocument()
        Dim FilePath As String = String.Empty
        Dim saveAsFileDlg As Win32.SaveFileDialog = New Win32.SaveFileDialog()
        saveAsFileDlg.DefaultExt = ".doc"
        ' Filter entries come in pairs of label and pattern. The chosen entry decides the
        ' extension added to the name, and that extension alone picks the builder below.
        saveAsFileDlg.Filter = "Microsoft Word files (*.doc)|*.doc|Microsoft Word 2007-2010 files (*.docx)|*.docx|Microsoft PowerPoint 97-2003 files (*.ppt)|*.ppt|Microsoft PowerPoint Presentations (*.pptx)|*.pptx|Microsoft PowerPoint Slide Show (*.pps)|*.pps|Microsoft PowerPoint Slide Show (*.ppsx)|*.ppsx"
        saveAsFileDlg.FilterIndex = 0

        BoardController.KeyBoardHost.GetCurrent().LockDrawingBoardPage(AppState.ActiveDrawingWindow)
        If saveAsFileDlg.ShowDialog(AppState.MainPanelView) = True Then
            FilePath = saveAsFileDlg.FileName
            If (FilePath.Length > 0) Then
                Dim Directoryname As String = IO.Path.GetDirectoryName(FilePath)
                Dim filenamewithoutext As String = IO.Path.GetFileNameWithoutExtension(FilePath)
                Dim sExt As String = IO.Path.GetExtension(FilePath)
                Try
                    Dim list As ArrayList = New ArrayList
                    Dim formatExt As String = ".jpg"
                    ' GetRandomFileName gives a new name under the temp path, so each export
                    ' writes into its own folder.
                    Dim path As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
                    If IO.Directory.Exists(path) = False Then IO.Directory.CreateDirectory(path)
                    Dim PageCount As Integer = AppState.DrawingBoard.DrawingPapers.PaperCount
                    ' The number of digits in the page count sets the zero padding, so the file
                    ' names sort in page order. With 12 pages the width is 2, so page 1 becomes
                    ' name01.jpg and page 12 becomes name12.jpg.
                    Dim Pagecountlength As Integer = PageCount.ToString.Length
                    For i As Integer = 0 To AppState.DrawingBoard.DrawingPapers.PaperCount - 1
                        ' This local FileName shadows the class field, so exporting never touches
                        ' the stored package path.
                        Dim FileName As String = IO.Path.Combine(path, filenamewithoutext & CStr(i + 1).PadLeft(Pagecountlength, "0"c) & formatExt)
                        ' ExportPage takes the zero-based page index, the format extension and the
                        ' target path. The list keeps the paths in page order, which becomes the
                        ' order of pictures or slides.
                        AppState.DrawingBoard.ExportPage(i, formatExt, FileName)
                        list.Add(FileName)
                    Next

                    Dim saveResult As Boolean = False
                    ' ToArray with GetType(String) returns a String array, which is assigned to a
                    ' String() here.
                    Dim arr As String() = list.ToArray(GetType(String))
                    ' The extension is compared in lower case, so .DOCX and .docx take the same
                    ' path. Any extension outside these cases leaves saveResult False and shows no
                    ' message.
                    Select Case sExt.ToLower
                        Case ".doc", ".docx"
                            saveResult = Save2Doc(arr, FilePath)
                        Case ".ppt", ".pptx", ".pps", ".ppsx", ".exe"
                            saveResult = Save2PPT(arr, FilePath)
                    End Select

                    ' Success is reported only when the builder returned True; each builder shows
                    ' its own failure message.
                    If (saveResult = True) Then
                        MessageBox.Show(Application.Current.Resources("SaveSuccess").ToString)
                    End If
                    ' Errors while removing the temp folder are swallowed, so they cannot turn a
                    ' finished save into an error message.
                    Try
                        If IO.Directory.Exists(path) Then
                            IO.Directory.Delete(path, True)
                        End If
                    Catch
                    End Try
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a new Word instance and adds each image as an inline picture on landscape pages sized
    ''' to the screen. It then saves in the format the extension asks for, and the Finally block
    ''' always closes the document and quits Word. Returns True only when no exception occurred up
    ''' to and including the save.
    ''' </summary>
    Private Function Save2Doc(ByVal arrImagefiles As String(), ByVal outputFilename As String) As Boolean
        Dim bln As Boolean = False
        Dim wordApp As Word.Application = Nothing
        Dim wordDoc As Word.Document = Nothing

        Try
            wordApp = New Word.Application
            wordDoc = wordApp.Documents.Add

            ' Pages are landscape and sized from SystemParameters' primary screen width and
            ' height, turned from 96 units an inch into Word's 72 points an inch.
            wordDoc.PageSetup.Orientation = Word.WdOrientation.wdOrientLandscape
            ' A 1920 by 1080 screen gives a 1440 by 810 point page.
            wordDoc.PageSetup.PageWidth = SystemParameters.PrimaryScreenWidth * 72 / 96
            wordDoc.PageSetup.PageHeight = SystemParameters.PrimaryScreenHeight * 72 / 96

            Dim index As Integer = 0
            ' Pictures go in list order. The paragraph after each one is placed through Word's
            ' Selection object, not through wordDoc.
            For Each image As String In arrImagefiles
                Dim inshape As Word.InlineShape = wordDoc.InlineShapes.AddPicture(image)
                wordApp.Selection.GoToNext(Word.WdGoToItem.wdGoToObject)
                wordApp.Selection.InsertParagraph()
            Next

            Dim sExt As String = IO.Path.GetExtension(outputFilename)
            Select Case sExt.ToLower
                Case ".doc"
                    ' wdFormatDocument writes the older binary .doc format;
                    ' wdFormatDocumentDefault writes .docx.
                    wordDoc.SaveAs(outputFilename, Word.WdSaveFormat.wdFormatDocument)
                Case ".docx"
                    wordDoc.SaveAs(outputFilename, Word.WdSaveFormat.wdFormatDocumentDefault)
            End Select

            bln = True
        Catch ex As Exception
            ' Any interop failure lands here, including failure to start Word at all, and the
            ' method then returns False.
            MessageBox.Show(Application.Current.Resources("SaveFailed").ToString)
        Finally
            Try
                If wordDoc IsNot Nothing Then
                    ' Close(False) discards changes, so the document is not saved again and no
                    ' prompt appears. Each cleanup step has its own Try, so a failing Close still
                    ' lets Quit run.
                    wordDoc.Close(False)
                    wordDoc = Nothing
                End If
            Catch
            End Try

            Try
                If wordApp IsNot Nothing Then
                    wordApp.Quit()
                    wordApp = Nothing
                End If
            Catch
            End Try

            ' Two collect-and-finalize passes let the runtime release the COM wrappers for the
            ' Word objects, so the Word process can end after Quit.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        Return bln
    End Function


    ''' <summary>
    ''' Follows the same pattern as Save2Doc for PowerPoint. A presentation gets one slide per
    ''' image, each picture covering the whole slide, and is saved by extension. The .exe output is
    ''' first saved as a temporary show file, which CreateSfxFile then packs.
    ''' </summary>
    Private Function Save2PPT(ByVal arrImagefiles As String(), ByVal outputFilename As String) As Boolean
        Dim bln As Boolean = False
        Dim pptApp As PowerPoint.Application = Nothing
        Dim pptPresentation As PowerPoint.Presentation = Nothing

        Dim fromPPAX As String = String.Empty
        Try
            pptApp = New PowerPoint.Application
            ' msoFalse creates the presentation without a window.
            pptPresentation = pptApp.Presentations.Add(Office.MsoTriState.msoFalse)

            ' Slide size is taken from the screen size as is, without the 72/96 conversion used
            ' for the Word pages.
            pptPresentation.PageSetup.SlideWidth = SystemParameters.PrimaryScreenWidth
            pptPresentation.PageSetup.SlideHeight = SystemParameters.PrimaryScreenHeight

            For Each image As String In arrImagefiles
                ' Each slide gets its own new custom layout at the next index. For the third image
                ' Slides.Count is 2, so the layout and the slide are both added at index 3.
                Dim CustomLayoutIndex As Integer = pptPresentation.Slides.Count + 1
                Dim clLayout_Title_and_Chart As PowerPoint.CustomLayout = pptPresentation.SlideMaster.CustomLayouts.Add(CustomLayoutIndex)
                Dim slideNew As PowerPoint.Slide = pptPresentation.Slides.AddSlide(CustomLayoutIndex, clLayout_Title_and_Chart)
                ' The picture is placed at 0,0 with the same width and height as the slide, so it
                ' fills the slide. The msoTrue argument stores the picture inside the
                ' presentation.
                slideNew.Shapes.AddPicture(image, Office.MsoTriState.msoTriStateMixed, Office.MsoTriState.msoTrue, 0, 0, SystemParameters.PrimaryScreenWidth, SystemParameters.PrimaryScreenHeight)
            Next

            Dim sExt As String = IO.Path.GetExtension(outputFilename)
            Select Case sExt.ToLower
                Case ".ppt"
                    ' ppSaveAsPresentation writes .ppt, ppSaveAsOpenXMLPresentation writes .pptx,
                    ' ppSaveAsShow writes .pps and ppSaveAsOpenXMLShow writes .ppsx.
                    pptPresentation.SaveAs(outputFilename, PowerPoint.PpSaveAsFileType.ppSaveAsPresentation, Office.MsoTriState.msoTriStateMixed)
                Case ".pptx"
                    pptPresentation.SaveAs(outputFilename, PowerPoint.PpSaveAsFileType.ppSaveAsOpenXMLPresentation, Office.MsoTriState.msoTriStateMixed)
                Case ".pps"
                    pptPresentation.SaveAs(outputFilename, PowerPoint.PpSaveAsFileType.ppSaveAsShow, Office.MsoTriState.msoTriStateMixed)
                Case ".ppsx"
                    pptPresentation.SaveAs(outputFilename, PowerPoint.PpSaveAsFileType.ppSaveAsOpenXMLShow, Office.MsoTriState.msoTriStateMixed)
                Case ".exe"
                    ' For .exe, the show is first saved as temp.ppax in the application directory.
                    ' CreateSfxFile then packs it from the SimplePlayer folder, and the temp file is
                    ' removed after the Office cleanup below.
                    fromPPAX = IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "temp.ppax")
                    ' fromPPAX is set before SaveAs, so the later delete is tried even if this
                    ' save throws.
                    pptPresentation.SaveAs(fromPPAX, PowerPoint.PpSaveAsFileType.ppSaveAsShow, Office.MsoTriState.msoTriStateMixed)
                    ' CreateSfxFile blocks until the command shell has exited, so the packed file
                    ' is complete before bln is set.
                    CreateSfxFile(fromPPAX, outputFilename)
            End Select

            bln = True
        Catch ex As Exception
            ' This failure uses the SaveFailedInsufficient resource, not the SaveFailed one that
            ' Save2Doc shows.
            MessageBox.Show(Application.Current.Resources("SaveFailedInsufficient").ToString)
        Finally
            Try
                If pptPresentation IsNot Nothing Then
                    ' Each cleanup step has its own Try, so a failure closing the presentation
                    ' still lets PowerPoint quit.
                    pptPresentation.Close()
                    pptPresentation = Nothing
                End If
            Catch
            End Try

            Try
                If pptApp IsNot Nothing Then
                    pptApp.Quit()
                    pptApp = Nothing
                End If
            Catch
            End Try

            ' As in Save2Doc, repeated collection releases the PowerPoint COM wrappers so the
            ' process can end.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        ' Runs after the Office cleanup, only for .exe output, and whether or not the save
        ' succeeded. A failed delete is ignored.
        If fromPPAX <> (String.Empty) Then
            Try
                IO.File.Delete(fromPPAX)
            Catch
            End Try
        End If
        Return bln
    End Function

    ''' <summary>
    ''' Builds a self-running file by driving a hidden command shell through its standard input. The
    ''' show file is archived, then the player stub, the archive and ConfigFile are joined into
    ''' filename.
    ''' </summary>
    Private Sub CreateSfxFile(ByVal showFile As String, ByVal filename As String)
        '设置启动信息
        Dim info As New System.Diagnostics.ProcessStartInfo()

        ' comspec names the command interpreter. UseShellExecute must be False for the stream
        ' redirection below to be allowed.
        info.FileName = System.Environment.GetEnvironmentVariable("comspec")
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        info.UseShellExecute = False
        info.CreateNoWindow = True

        '创建进程
        Dim pro As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)

        '重定向输入输出流
        Dim writer As System.IO.StreamWriter = pro.StandardInput
        ' AutoFlush sends each command line to the shell as soon as it is written.
        writer.AutoFlush = True
        Dim reader As System.IO.StreamReader = pro.StandardOutput

        '无窗口模式执行winrar命令
        Dim FileNameWithoutExt As String = System.IO.Path.GetFileNameWithoutExtension(filename)
        ' The archive name has no folder, so it is created in the SimplePlayer folder that the cd
        ' line switches to. For D:\out\demo.exe it is demo.rar there.
        Dim rarName As String = FileNameWithoutExt & ".rar"
        ' The lines are sent to cmd in this order: change to the SimplePlayer folder under the
        ' application directory, pack the show into the archive with winrar and wait for it, join
        ' Player.sfx, the archive and ConfigFile byte-for-byte into the chosen file, delete the
        ' archive, and exit.
        writer.WriteLine("cd /d " & System.AppDomain.CurrentDomain.BaseDirectory & "SimplePlayer\")
        ' start with an empty title and /wait makes the shell wait for the archiver to finish
        ' before the copy line runs.
        writer.WriteLine(String.Format("start """" /wait winrar a -r -ep -m5 ""{0}"" ""{1}""", rarName, showFile))
        ' copy /b joins binary files in the listed order and writes the result to the full output
        ' path.
        writer.WriteLine(String.Format("copy /b Player.sfx + ""{0}"" + ConfigFile ""{1}""", rarName, filename))
        writer.WriteLine(String.Format("del /f /q ""{0}""", rarName))
        writer.WriteLine("exit")

        ' cmd's output is read to its end, so a full pipe cannot stall it, and Save2PPT deletes
        ' temp.ppax only after cmd has finished.
        reader.ReadToEnd()
        pro.WaitForExit()
        ' Close frees the process object's resources once the shell has exited.
        pro.Close()
    End Sub


    ''' <summary>
    ''' Export 2 image/vidio file
    ''' </summary>
    Private Sub File_Export()
        ' The options dialog is modal, and its PageArray is read after it closes.
        Dim dialog As DlgExportOption = New DlgExportOption
        dialog.Owner = AppState.MainPanelView
        dialog.ShowDialog()

        Dim indexarray As Array = dialog.PageArray
        ' Nothing or an empty array means no pages were chosen, and the export stops before any
        ' save dialog appears.
        If indexarray Is Nothing OrElse indexarray.Length = 0 Then
            Exit Sub
        End If

        Dim FilePath As String = String.Empty
        Dim saveFileDlg As Win32.SaveFileDialog = New Win32.SaveFileDialog()
        saveFileDlg.DefaultExt = ".bmp"
        ' The chosen extension, .bmp, .jpg or .png, is passed to ExportPage as the image format.
        saveFileDlg.Filter = "Bmp image|*.bmp|Jpeg image|*.jpg|PNG image|*.png"
        saveFileDlg.FilterIndex = 0

        BoardController.KeyBoardHost.GetCurrent().LockDrawingBoardPage(AppState.ActiveDrawingWindow)
        If saveFileDlg.ShowDialog(AppState.MainPanelView) = True Then
            FilePath = saveFileDlg.FileName
            If FilePath.Length > 0 Then
                Dim Directoryname As String = IO.Path.GetDirectoryName(FilePath)
                Dim filenamewithoutext As String = IO.Path.GetFileNameWithoutExtension(FilePath)
                Dim sExt As String = IO.Path.GetExtension(FilePath)
                Try
                    ' A single page is written to the exact chosen path.
                    If indexarray.Length = 1 Then
                        AppState.DrawingBoard.ExportPage(indexarray(0), sExt, FilePath)
                    Else
                        ' For several pages, index+1 is padded to the digit count of the number of
                        ' selected pages. Selecting pages 0, 4 and 9 gives width 1 and the files
                        ' name1, name5 and name10 beside the chosen path; the chosen path itself
                        ' is not written.
                        Dim Pagecount As Integer = indexarray.Length
                        Dim Pagecountlength As Integer = Pagecount.ToString.Length
                        For Each index As Integer In indexarray
                            AppState.DrawingBoard.ExportPage(index, sExt, IO.Path.Combine(Directoryname, filenamewithoutext & CStr(index + 1).PadLeft(Pagecountlength, "0"c) & sExt))
                        Next
                    End If
                    ' Success is shown only after every page is exported. The first exception
                    ' stops the loop and shows its message, and pages already written stay on
                    ' disk.
                    MessageBox.Show(Application.Current.Resources("exportSuccessfully").ToString)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Print preview
    ''' </summary>
    Private Sub File_Print()
        ' The preview window is shown modal, without an owner window.
        Dim printPreview As PrintPreview = New PrintPreview
        printPreview.ShowDialog()
    End Sub

    ''' <summary>
    ''' Export selected drawing elements to a stand alone file
    ''' </summary>
    Private Sub Edit_ExportSelectedElements()
        ' Uses the same dialog as File_Export, but only the current selection is exported, to the
        ' exact chosen path. The extension sets the image format.
        Dim FilePath As String = String.Empty
        Dim saveFileDlg As Win32.SaveFileDialog = New Win32.SaveFileDialog()
        saveFileDlg.DefaultExt = ".bmp"
        saveFileDlg.Filter = "Bmp image|*.bmp|Jpeg image|*.jpg|PNG image|*.png"
        saveFileDlg.FilterIndex = 0

        BoardController.KeyBoardHost.GetCurrent().LockDrawingBoardPage(AppState.ActiveDrawingWindow)
        If saveFileDlg.ShowDialog(AppState.MainPanelView) = True Then
            FilePath = saveFileDlg.FileName
            If FilePath.Length > 0 Then
                Dim Directoryname As String = IO.Path.GetDirectoryName(FilePath)
                Dim filenamewithoutext As String = IO.Path.GetFileNameWithoutExtension(FilePath)
                Dim sExt As String = IO.Path.GetExtension(FilePath)
                Try
                    AppState.DrawingBoard.ExportSelectedElements(sExt, FilePath)
                    MessageBox.Show(Application.Current.Resources("exportSuccessfully").ToString)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If
    End Sub
#End Region

#Region "Insert Commonds"
    ''' <summary>
    ''' Insert file
    ''' </summary>
    ''' <param name="mediaType">1 = image
    ''' 2 = audio
    ''' 3 = video
    ''' </param>
    Private Shared IsInsertDlgOpened As Boolean = False
    ''' <summary>
    ''' The shared flag makes a second call return at once while a dialog from this method is still
    ''' open. Finally clears the flag whether the dialog ends normally, is cancelled or throws.
    ''' Exceptions are rethrown to the caller after that.
    ''' </summary>
    Public Sub Insert(ByVal mediaType As Integer)
        Try
            If (IsInsertDlgOpened) Then Exit Sub
            IsInsertDlgOpened = True

            Dim FilePath As String = String.Empty
            Dim OpenFileDlg As Win32.OpenFileDialog = New Win32.OpenFileDialog()

            ' The filter follows these values as written: 0 all files, 1 photo, 2 audio, 3 video.
            ' Any other value leaves the filter unset. The insert commands pass 1, 2 and 3.
            Select Case mediaType
                Case 0
                    OpenFileDlg.Filter = "All File (*.*)|*.*"
                Case 1
                    OpenFileDlg.Filter = "Photo File(*.jpg,*.png,*.gif,*.bmp)|*.jpg;*.png;*.gif;*.bmp"
                Case 2
                    OpenFileDlg.Filter = "Audio File(*.wma,*.mp3)|*.wma;*.mp3"
                Case 3
                    OpenFileDlg.Filter = "Video File(*.avi,*.mp4,*.wmv)|*.avi;*.mp4;*.wmv"
            End Select

            OpenFileDlg.RestoreDirectory = True

            If OpenFileDlg.ShowDialog(AppState.MainPanelView) = True Then
                FilePath = OpenFileDlg.FileName
                ' Rect.Empty is passed because no target area is chosen through this dialog.
                Insert(FilePath, Rect.Empty)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            IsInsertDlgOpened = False
        End Try
    End Sub

    ''' <summary>
    ''' Decides between image and other media by extension only, then inserts on the current paper
    ''' and resets the drawing tool. The inserted Uri is built from the path returned by
    ''' AppState.CacheManager.GetCacheFile, not from strFileName directly.
    ''' </summary>
    Public Sub Insert(ByVal strFileName As String, ByVal rect As Rect)
        Dim fi As New IO.FileInfo(strFileName)
        Dim exts As New ArrayList(New String() {".bmp", ".jpg", ".png", ".gif"})
        Dim strLocalFileName As String = AppState.CacheManager.GetCacheFile(strFileName)
        ' The extension is lowercased, so .PNG matches. Only .bmp, .jpg, .png and .gif go to
        ' InsertImage; every other extension, the audio ones included, goes to InsertVideo.
        If exts.Contains(fi.Extension.ToLower()) Then
            AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertImage(New Uri(strLocalFileName), rect)
        Else
            AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertVideo(New Uri(strLocalFileName), rect)
        End If
        ' Every insert ends by setting the tool to ToolType.None.
        AppState.MainPanelView.SetDrawingTool(ToolType.None)
    End Sub

#End Region

#Region "Help commonds"

    ''' <summary>
    ''' Exit application
    ''' </summary>
    Private Sub ExitApp()
        ' Cancel in the save prompt keeps the application running.
        If (PromptSaveFileAndContinue() = False) Then
            Exit Sub
        End If

        ' The check skips Shutdown when no WPF Application object exists.
        If Application.Current IsNot Nothing Then
            Application.Current.Shutdown()
        End If
    End Sub

    ''' <summary>
    '''  Display zaltaro help files
    ''' </summary>
    Private Sub Help_Content()
        ' The help file is looked up in the Help folder under the application base directory, and
        ' a missing file only shows the localized message.
        Dim HelpFile As String = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Help\ZaltaRo.chm")
        If System.IO.File.Exists(HelpFile) = False Then
            System.Windows.MessageBox.Show(Application.Current.Resources("HelpFileNotFound").ToString)
            Exit Sub
        End If
        Try
            ' The process returned by ProcessEx.StartOneInstance is passed to SetProcessTopmost. A
            ' failure in either call is shown as a message.
            Dim hProcess As System.Diagnostics.Process = ProcessEx.StartOneInstance(HelpFile)
            ProcessEx.SetProcessTopmost(hProcess)
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Help_Update_Check()
        ' Only shows the localized checkForUpdate text; nothing is fetched.
        System.Windows.MessageBox.Show(Application.Current.Resources("checkForUpdate").ToString, Application.Current.Resources("updatecheck").ToString)
    End Sub
    Private Sub Help_Update_DownloadCenter()
        Try
            ' UseShellExecute True opens the address with its default handler. If starting it
            ' throws, SetDisplayMode is skipped and the error is ignored.
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("http://www.vendor.example/en/Service/DownLoadCenter.aspx") With {.UseShellExecute = True})
            BoardController.GetInstance().SetDisplayMode(BoardArgs.Finish)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Help_About()
        Dim aboutWin As WindowAbout = New WindowAbout
        ' Owned by Application.Current.MainWindow, while the file dialogs above use
        ' AppState.MainPanelView as their owner.
        aboutWin.Owner = Application.Current.MainWindow
        aboutWin.ShowDialog()
    End Sub

#End Region

#Region "Public Propoerries"
    ''' <summary>
    ''' Every command property below builds its DelegateCommand on first read and keeps it in its
    ''' field, so repeated reads return the same instance.
    ''' </summary>
    Public ReadOnly Property FileNewCommand() As System.Windows.Input.ICommand
        Get
            If _fileNewCommand Is Nothing Then
                _fileNewCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(New Action(AddressOf File_New))
            End If
            Return _fileNewCommand
        End Get
    End Property
    Public ReadOnly Property FileOpenCommand() As System.Windows.Input.ICommand
        Get
            If _fileOpenCommand Is Nothing Then
                _fileOpenCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(New Action(AddressOf File_Open))
            End If
            Return _fileOpenCommand
        End Get
    End Property
    Public ReadOnly Property FileCloseCommand() As System.Windows.Input.ICommand
        Get
            If _fileCloseCommand Is Nothing Then
                _fileCloseCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(New Action(AddressOf File_Close))
            End If
            Return _fileCloseCommand
        End Get
    End Property
    Public ReadOnly Property FileSaveCommand() As System.Windows.Input.ICommand
        Get
            If _fileSaveCommand Is Nothing Then
                _fileSaveCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(New Action(AddressOf File_Save))
            End If
            Return _fileSaveCommand
        End Get
    End Property
    Public ReadOnly Property FileSaveAsCommand() As System.Windows.Input.ICommand
        Get
            If _fileSaveAsCommand Is Nothing Then
                ' Save As runs File_SaveAsOfficeDocument, the Word and PowerPoint export, not
                ' File_SaveAs.
                _fileSaveAsCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(New Action(AddressOf File_SaveAsOfficeDocument))
            End If
            Return _fileSaveAsCommand
        End Get
    End Property
    Public ReadOnly Property FileImportCommand() As System.Windows.Input.ICommand
        Get
            If _fileImportCommand Is Nothing Then
                _fileImportCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                    Sub()
                        Dim openFileDlg As Win32.OpenFileDialog = New Win32.OpenFileDialog()
                        openFileDlg.ShowDialog()
                    End Sub)
            End If
            Return _fileImportCommand
        End Get
    End Property
    Public ReadOnly Property FileExportCommand() As System.Windows.Input.ICommand
        Get
            If _fileExportCommand Is Nothing Then
                _fileExportCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                    Sub()
                        File_Export()
                    End Sub)
            End If
            Return _fileExportCommand
        End Get
    End Property
    Public ReadOnly Property FilePrintCommand() As System.Windows.Input.ICommand
        Get
            If _filePrintCommand Is Nothing Then
                _filePrintCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                    Sub()
                        File_Print()
                    End Sub)
            End If
            Return _filePrintCommand
        End Get
    End Property
    Public ReadOnly Property FileInfoCommand() As System.Windows.Input.ICommand
        Get
            If _fileInfoCommand Is Nothing Then
                _fileInfoCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                End Sub)
            End If
            Return _fileInfoCommand
        End Get
    End Property
    Public ReadOnly Property FileExitCommand() As System.Windows.Input.ICommand
        Get
            If _fileExitCommand Is Nothing Then
                _fileExitCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(New Action(AddressOf ExitApp))
            End If
            Return _fileExitCommand
        End Get
    End Property
    ''' <summary>
    ''' Undo, Redo, Copy, Cut and Paste each pass the board's matching Can property as the enabling
    ''' test.
    ''' </summary>
    Public ReadOnly Property EditUndoCommand() As System.Windows.Input.ICommand
        Get
            If _editUndoCommand Is Nothing Then
                _editUndoCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Undo()
                End Sub,
                Function() AppState.DrawingBoard.CanUndo)
            End If
            Return _editUndoCommand
        End Get
    End Property
    Public ReadOnly Property EditRedoCommand() As System.Windows.Input.ICommand
        Get
            If _editRedoCommand Is Nothing Then
                _editRedoCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Redo()
                End Sub,
                Function() AppState.DrawingBoard.CanRedo)
            End If
            Return _editRedoCommand
        End Get
    End Property
    Public ReadOnly Property EditCopyCommand() As System.Windows.Input.ICommand
        Get
            If _editCopyCommand Is Nothing Then
                _editCopyCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Copy()
                End Sub,
                Function() AppState.DrawingBoard.CanCopy)
            End If
            Return _editCopyCommand
        End Get
    End Property
    Public ReadOnly Property EditCutCommand() As System.Windows.Input.ICommand
        Get
            If _editCutCommand Is Nothing Then
                _editCutCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Cut()
                End Sub,
                Function() AppState.DrawingBoard.CanCut)
            End If
            Return _editCutCommand
        End Get
    End Property
    Public ReadOnly Property EditPasteCommand() As System.Windows.Input.ICommand
        Get
            If _editPasteCommand Is Nothing Then
                _editPasteCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Paste()

                End Sub,
                Function() AppState.DrawingBoard.CanPaste)
            End If
            Return _editPasteCommand
        End Get
    End Property
    ''' <summary>
    ''' Clone reuses CanCopy as its enabling test.
    ''' </summary>
    Public ReadOnly Property EditCloneCommand() As System.Windows.Input.ICommand
        Get
            If _editCloneCommand Is Nothing Then
                _editCloneCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Clone()
                End Sub,
                Function() AppState.DrawingBoard.CanCopy)
            End If
            Return _editCloneCommand
        End Get
    End Property
    ''' <summary>
    ''' Select all and the inverse command are enabled when the current paper has any element. The
    ''' commands after them are enabled only when the current paper has a selection.
    ''' </summary>
    Public ReadOnly Property EditSelectAllCommand() As System.Windows.Input.ICommand
        Get
            If _editSelectAllCommand Is Nothing Then
                _editSelectAllCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.SelectAll()
                End Sub,
                Function()
                    Dim elementcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountElements
                    Return IIf(elementcount > 0, True, False)
                End Function)
            End If
            Return _editSelectAllCommand
        End Get
    End Property
    Public ReadOnly Property EditRevSelectedCommand() As System.Windows.Input.ICommand
        Get
            If _editRevSelectedCommand Is Nothing Then
                _editRevSelectedCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    ' This command runs Inverse and is enabled whenever the current paper has any
                    ' element.
                    AppState.DrawingBoard.Inverse()
                End Sub,
                Function()
                    Dim elementcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountElements
                    Return IIf(elementcount > 0, True, False)

                End Function)
            End If
            Return _editRevSelectedCommand
        End Get
    End Property
    Public ReadOnly Property EditUnSelectedCommand() As System.Windows.Input.ICommand
        Get
            If _editUnSelectedCommand Is Nothing Then
                _editUnSelectedCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    ' This command runs DeSelectAll and is enabled only while something is selected.
                    AppState.DrawingBoard.DeSelectAll()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editUnSelectedCommand
        End Get
    End Property
    Public ReadOnly Property EditDeleteCommand() As System.Windows.Input.ICommand
        Get
            If _editDeleteCommand Is Nothing Then
                _editDeleteCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Del()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editDeleteCommand
        End Get
    End Property
    Public ReadOnly Property EditGroupCommand() As System.Windows.Input.ICommand
        Get
            If _editGroupCommand Is Nothing Then
                _editGroupCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Group()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editGroupCommand
        End Get
    End Property
    Public ReadOnly Property EditUnGroupCommand() As System.Windows.Input.ICommand
        Get
            If _editUnGroupCommand Is Nothing Then
                _editUnGroupCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Ungroup()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editUnGroupCommand
        End Get
    End Property
    Public ReadOnly Property EditLockCommand() As System.Windows.Input.ICommand
        Get
            If _editLockCommand Is Nothing Then
                _editLockCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Lock()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editLockCommand
        End Get
    End Property
    Public ReadOnly Property EditUnLockCommand() As System.Windows.Input.ICommand
        Get
            If _editUnLockCommand Is Nothing Then
                _editUnLockCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.Unlock()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editUnLockCommand
        End Get
    End Property
    Public ReadOnly Property EditBringToFrontCommand() As System.Windows.Input.ICommand
        Get
            If _editBringToFrontCommand Is Nothing Then
                _editBringToFrontCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
           Sub()
               AppState.DrawingBoard.BringToFront()
           End Sub,
           Function()
               Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
               Return IIf(selectedcount > 0, True, False)
           End Function)
            End If
            Return _editBringToFrontCommand
        End Get
    End Property
    Public ReadOnly Property EditSendToBackCommand() As System.Windows.Input.ICommand
        Get
            If _editSendToBackCommand Is Nothing Then
                _editSendToBackCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.SendToBack()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editSendToBackCommand
        End Get
    End Property
    Public ReadOnly Property EditBringToTopCommand() As System.Windows.Input.ICommand
        Get
            If _editBringToTopCommand Is Nothing Then
                _editBringToTopCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
               Sub()
                   AppState.DrawingBoard.BringToTop()
               End Sub,
               Function()
                   Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                   Return IIf(selectedcount > 0, True, False)
               End Function)
            End If
            Return _editBringToTopCommand
        End Get
    End Property
    Public ReadOnly Property EditSendToBottomCommand() As System.Windows.Input.ICommand
        Get
            If _editSendToBottomCommand Is Nothing Then
                _editSendToBottomCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    AppState.DrawingBoard.SendToBottom()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editSendToBottomCommand
        End Get
    End Property
    ''' <summary>
    ''' Enabled only with a selection, because Edit_ExportSelectedElements exports just the selected
    ''' elements.
    ''' </summary>
    Public ReadOnly Property EditSaveAsImageFileCommand() As System.Windows.Input.ICommand
        Get
            If _editSaveAsImageFileCommand Is Nothing Then
                _editSaveAsImageFileCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Edit_ExportSelectedElements()
                End Sub,
                Function()
                    Dim selectedcount = AppState.DrawingBoard.DrawingPapers.CurrentPaper.CountSelections
                    Return IIf(selectedcount > 0, True, False)
                End Function)
            End If
            Return _editSaveAsImageFileCommand
        End Get
    End Property
    Public ReadOnly Property InsertElementCommand() As System.Windows.Input.ICommand
        Get
            If _insertElementCommand Is Nothing Then
                _insertElementCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                End Sub)
            End If
            Return _insertElementCommand
        End Get
    End Property
    ''' <summary>
    ''' The three insert commands pass 1, 2 and 3 to Insert, which picks the photo, audio and video
    ''' filters.
    ''' </summary>
    Public ReadOnly Property InsertImageCommand() As System.Windows.Input.ICommand
        Get
            If _insertImageCommand Is Nothing Then
                _insertImageCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Insert(1)
                End Sub)
            End If
            Return _insertImageCommand
        End Get
    End Property
    Public ReadOnly Property InsertAudioCommand() As System.Windows.Input.ICommand
        Get
            If _insertAudioCommand Is Nothing Then
                _insertAudioCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Insert(2)
                End Sub)
            End If
            Return _insertAudioCommand
        End Get
    End Property
    Public ReadOnly Property InsertVideoCommand() As System.Windows.Input.ICommand
        Get
            If _insertVideoCommand Is Nothing Then
                _insertVideoCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Insert(3)
                End Sub)
            End If
            Return _insertVideoCommand
        End Get
    End Property

    Public ReadOnly Property HelpContentCommand() As System.Windows.Input.ICommand
        Get
            If _helpContentCommand Is Nothing Then
                _helpContentCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Help_Content()
                End Sub)
            End If
            Return _helpContentCommand
        End Get
    End Property

    Public ReadOnly Property HelpAboutCommand() As System.Windows.Input.ICommand
        Get
            If _helpAboutCommand Is Nothing Then
                _helpAboutCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Help_About()
                End Sub)
            End If
            Return _helpAboutCommand
        End Get
    End Property

    Public ReadOnly Property UpdateCheckCommand() As System.Windows.Input.ICommand
        Get
            If _updateCheckCommand Is Nothing Then
                _updateCheckCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Help_Update_Check()
                End Sub)
            End If
            Return _updateCheckCommand
        End Get
    End Property
    Public ReadOnly Property UpdateDownloadCenterCommand() As System.Windows.Input.ICommand
        Get
            If _updateDownloadCenterCommand Is Nothing Then
                _updateDownloadCenterCommand = New SmartStudio.WPFComponent.Commands.DelegateCommand(
                Sub()
                    Help_Update_DownloadCenter()
                End Sub)
            End If
            Return _updateDownloadCenterCommand
        End Get
    End Property
#End Region

#Region "Global propoerries localization"
    ''' <summary>
    ''' Holds the single instance. The constructor sets it itself.
    ''' </summary>
    Private Shared _current As DrawingWindowModel = Nothing

    ''' <summary>
    ''' The constructor is private and guarded, so a second construction throws
    ''' InvalidOperationException and all access goes through Current.
    ''' </summary>
    Private Sub New()
        If _current IsNot Nothing Then Throw New InvalidOperationException("DrawingWindowModel only created once.")
        _current = Me
    End Sub

    Public Shared ReadOnly Property Current() As DrawingWindowModel
        Get
            ' The instance is created on first read. The constructor already stores itself in
            ' _current, so this assignment sets the same object again.
            If _current Is Nothing Then _current = New DrawingWindowModel()
            Return _current
        End Get
    End Property
#End Region

#Region "Command"
    ''' <summary>
    ''' Each field is Nothing until its property getter first runs, then holds that command for the
    ''' life of the instance.
    ''' </summary>
    Private _fileNewCommand As DelegateCommand
    Private _fileOpenCommand As DelegateCommand
    Private _fileCloseCommand As DelegateCommand
    Private _fileSaveCommand As DelegateCommand
    Private _fileSaveAsCommand As DelegateCommand
    Private _fileImportCommand As DelegateCommand
    Private _fileExportCommand As DelegateCommand
    Private _filePrintCommand As DelegateCommand
    Private _fileInfoCommand As DelegateCommand
    Private _fileExitCommand As DelegateCommand

    Private _editUndoCommand As DelegateCommand
    Private _editRedoCommand As DelegateCommand
    Private _editCopyCommand As DelegateCommand
    Private _editCutCommand As DelegateCommand
    Private _editPasteCommand As DelegateCommand
    Private _editCloneCommand As DelegateCommand
    Private _editSelectAllCommand As DelegateCommand
    Private _editRevSelectedCommand As DelegateCommand
    Private _editUnSelectedCommand As DelegateCommand
    Private _editDeleteCommand As DelegateCommand
    Private _editGroupCommand As DelegateCommand
    Private _editUnGroupCommand As DelegateCommand
    Private _editLockCommand As DelegateCommand
    Private _editUnLockCommand As DelegateCommand
    Private _editBringToFrontCommand As DelegateCommand
    Private _editSendToBackCommand As DelegateCommand
    Private _editBringToTopCommand As DelegateCommand
    Private _editSendToBottomCommand As DelegateCommand
    Private _editSaveAsImageFileCommand As DelegateCommand


    Private _insertElementCommand As DelegateCommand
    Private _insertImageCommand As DelegateCommand
    Private _insertAudioCommand As DelegateCommand
    Private _insertVideoCommand As DelegateCommand

    Private _helpContentCommand As DelegateCommand
    Private _helpAboutCommand As DelegateCommand

    Private _updateCheckCommand As DelegateCommand
    Private _updateDownloadCenterCommand As DelegateCommand


#End Region

End Class
