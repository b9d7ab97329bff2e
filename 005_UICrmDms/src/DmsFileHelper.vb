Imports System.IO
Imports System.Drawing
Imports System.Windows.Media.Imaging
Imports Api.CrmDms
Imports Ixtelix.Windows.Tools
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Ixtelix.Data

Public Module DmsFileHelper
    ''' <summary>
    ''' Processes started for opened attachments, kept so they can be ended before the temp folder
    ''' is deleted.
    ''' </summary>
    Private ReadOnly OpenFiles As New List(Of Process)

    <DllImport("gdi32.dll")>
    Private Function DeleteObject(hObject As IntPtr) As Boolean
    End Function

    Public Sub Open(DmsFile As DmsFile)
        ' An existing temp copy is reopened as it is; only a missing one is written from the
        ' database.
        If Not File.Exists(DmsFile.TmpFileName) Then
            If Not CreateTmpFile(DmsFile) Then Exit Sub
            ' Process.Start returns Nothing when no new process is started; cleanup drops such
            ' entries.
            OpenFiles.Add(Process.Start(DmsFile.TmpFileName))
        Else
            OpenFiles.Add(Process.Start(DmsFile.TmpFileName))
        End If
    End Sub

    Function GetIconBitMapSource(DmsFile As DmsFile) As BitmapSource
        Dim IcnByteArr = DmsFile.DmsIconRead
        If IcnByteArr Is Nothing OrElse IcnByteArr.Length = 0 Then Return Nothing

        Dim IcnBmp As Bitmap
        Using mem = New MemoryStream(IcnByteArr)
            ' Copied into a new Bitmap because a GDI+ image from a stream needs that stream open,
            ' and it is disposed next.
            Using img = Image.FromStream(mem)
                IcnBmp = New Bitmap(img)
            End Using
        End Using
        Dim hBmp As IntPtr = IcnBmp.GetHbitmap()
        Try
            ' The result is a 32x32 WPF image.
            Return Interop.Imaging.CreateBitmapSourceFromHBitmap(hBmp, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromWidthAndHeight(32, 32))
        Finally
            DeleteObject(hBmp)
            IcnBmp.Dispose()
        End Try


    End Function

    'checks if the customer note is saved and displays a dialog for saving if it isn't saved and returns true if saved or ok to 
    'save, returns false if the customer note has changes but it failed to save
    Friend Function TrySave(custNote As CustomerNote, Optional win As Window = Nothing) As Boolean

        If custNote Is Nothing Then Throw New ArgumentNullException(NameOf(custNote))
        'if custNote contains changes, save the customer note first if the user permits
        If custNote.HasChanges Then
            ' If the data check fails, the user is not asked and False is returned.
            If Not Ixtelix.Data.Windows.Tools.DataUIHelper.CheckData(custNote, "CRM", False, True) Then Return False
            If win Is Nothing Then win = Application.Current.MainWindow
            ' Only Yes saves; any other answer leaves the note unsaved and returns False.
            If MessageBox.Show(win, "Bevor Sie einen Anhang hinzugefügen können, muss zuerst gespeichert werden. Wollen Sie jetzt speichern?", "CRM", MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return False
            custNote.Save(False)
        End If
        Return True
    End Function

    Public Function DmsFileDialog(custNote As CustomerNote) As DmsFile
        If custNote Is Nothing Then Throw New ArgumentNullException(NameOf(custNote))

        ' Both filter entries accept all files, so FilterIndex 2 changes nothing about what can be
        ' picked.
        Dim OpenFileDialog As OpenFileDialog = New OpenFileDialog() With {.Title = "Attachment", .InitialDirectory = "C:\", .Filter = "All files (*.*)|*.*|All files (*.*)|*.*", .FilterIndex = 2, .RestoreDirectory = True}
        If OpenFileDialog.ShowDialog Then
            'File checked is valid / exists, get Read and write it into the DmsFile object / table
            Return DmsFileFromPath(custNote, OpenFileDialog.FileName)
        Else
            Return Nothing
        End If
    End Function

    Public Function DmsFileFromPath(custNote As CustomerNote, path As String) As DmsFile
        If custNote Is Nothing Then Throw New ArgumentNullException(NameOf(custNote))
        If String.IsNullOrWhiteSpace(path) Then Throw New ArgumentNullException(NameOf(path))

        Dim f As FileInfo
        Dim DmsObjByteArr As Byte()
        Dim DmsIconByteArr As Byte()
        Try
            f = New FileInfo(path)
            'Read the file into a bytearray
            DmsObjByteArr = File.ReadAllBytes(path)
            DmsIconByteArr = GetIcon(f)
        Catch ex As Exception
            MessageBox.Show("Error Reading File" & vbCrLf & ex.Message)
            Return Nothing
        End Try

        'DMS store is a Collection of DMS files instead of one file
        If custNote.DmsStore.Count > 0 Then
            ' Iterates a snapshot so deleting entries cannot disturb the loop.
            For Each DmsFile In custNote.DmsStore.ToArray
                DmsFile.Delete()
            Next
            custNote.DmsStore.Save(False)
        End If

        Dim newDmsFile = custNote.DmsStore.AddNew()
        'Pass the file
        Try
            newDmsFile.DmsObjName = f.Name
            newDmsFile.Save(False)
            'Write the file into the DMS storage
            newDmsFile.DmsObjWrite(DmsObjByteArr)
            newDmsFile.DmsIconWrite(DmsIconByteArr)
            custNote.Save(False)
            Return newDmsFile
            'File reading / writing failed
        Catch ex As Exception
            ' Any failure here shows the message and returns Nothing; the previous attachment is
            ' already deleted by then.
            MessageBox.Show("Error Reading File" & vbCrLf & ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function DeleteDmsStoreTempDir() As Boolean
        ' Without a temp folder nothing was opened, so closing may go on.
        If Directory.Exists(DmsFile.TempDir) Then
            'Close all open Files
            If OpenFiles.Count <> 0 Then
                For Each process In OpenFiles.ToArray
                    If process Is Nothing Then
                        OpenFiles.Remove(process)
                        Continue For
                    End If

                    If Not process.HasExited Then
                        ' Running viewers are ended so their open handles do not block deleting
                        ' the files.
                        process.Kill()
                        process.Close()
                        process.Dispose()
                    End If
                    OpenFiles.Remove(process)
                Next
            End If

            'Delete all files in DMS store
            For Each discFile In Directory.GetFiles(DmsFile.TempDir, "*", SearchOption.AllDirectories)
                Try
                    ' File.Delete fails on read-only files, so the attributes are reset first.
                    File.SetAttributes(discFile, FileAttributes.Normal)
                    File.Delete(discFile)

                Catch ex As Exception
                    ' The first file that cannot be deleted stops the cleanup, and the False
                    ' result cancels the window close.
                    MessageBox.Show("Um das Fenster zu schliessen zu können, müssen Sie zuerst die geöffneten Anhang schliessen", "CRM", MessageBoxButton.OK, MessageBoxImage.Error)
                    Return False
                End Try
            Next
            Directory.Delete(DmsFile.TempDir, True)

        End If
        Return True
    End Function

    Function GetIcon(File As FileInfo) As Byte()
        Using Icn = Icon.ExtractAssociatedIcon(File.FullName), Bmp = Icn.ToBitmap
            'Make the black background transparent
            Bmp.MakeTransparent(Color.Black)
            'Convert to bytearray to save it in the database
            Dim conv As New ImageConverter
            Return CType(conv.ConvertTo(Bmp, GetType(Byte())), Byte())
        End Using
    End Function

    'Writes the DMS file into a temporary directory and returns true if it was successful
    Private Function CreateTmpFile(DmsFile As DmsFile) As Boolean
        Dim DmsObjByteArr As Byte() = DmsFile.DmsObjRead
        If DmsObjByteArr Is Nothing Then
            Return False
        End If
        ' Without content or a name, no temp file is written and Open does nothing.
        If String.IsNullOrEmpty(DmsFile.DmsObjName) Then Return False
        Dim ResBool As Boolean = False
        'Creates the folder for the temp files
        Directory.CreateDirectory(DmsFile.TempDir)
        'Creates a new path for the newly created temp file.
        Dim newPath As String = Path.Combine(DmsFile.TempDir, Path.GetRandomFileName(), DmsFile.DmsObjName)
        Try
            ' Each copy gets its own subfolder, so attachments with the same name do not replace
            ' each other.
            Directory.CreateDirectory(Path.GetDirectoryName(newPath))
            If File.Exists(newPath) Then
                File.Delete(newPath)
            End If

            Using fs As FileStream = File.Create(newPath)
                fs.Write(DmsObjByteArr, 0, DmsObjByteArr.Length)
                fs.Close()
            End Using
            ResBool = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Creating Temp File")
            ResBool = False
        End Try
        ' Set even when writing failed; Open checks the return value before starting a process.
        DmsFile.TmpFileName = newPath
        Return ResBool
    End Function
End Module
