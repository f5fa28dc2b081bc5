' Wraps common file and folder jobs. It saves and loads lines of text, lists or renames the files
' in a folder, and ensures a folder exists. Most routines catch every exception and report failure
' through their return value: False, Nothing, or for LoadArrayFromFile a message box.
Imports System.IO
Public Module PRIRIMEXFileSystem
    Public Function SaveArrayToFile(lines As List(Of String), PathToSave As String, Optional Append As Boolean = False) As Boolean

        Try
            ' Without Append an existing file is deleted first, so the file ends up holding only
            ' these lines.
            If My.Computer.FileSystem.FileExists(PathToSave) And Not Append Then
                System.IO.File.Delete(PathToSave)
            End If
            Using sw As StreamWriter = New StreamWriter(PathToSave, Append)
                Dim s As String
                For Each s In lines
                    sw.WriteLine(s)
                Next
                sw.Flush()
                sw.Close()
            End Using

        Catch ex As Exception
            ' Any failure, such as a missing folder or a locked file, gives False rather than an
            ' exception.
            Return False
        End Try
        Return True
    End Function
    Public Function LoadArrayFromFile(PathToLoad As String) As List(Of String)
        Dim output As New List(Of String)
        Try
            If My.Computer.FileSystem.FileExists(PathToLoad) Then
                For Each line In File.ReadAllLines(PathToLoad)
                    output.Add(line)
                Next

            Else
                ' A missing file is sent to the same Catch as read errors, so it also shows a
                ' message box.
                Throw New Exception("File does not exist!")

            End If
        Catch ex As Exception
            SendErrorMessage(ex.Message)
            ' Callers get Nothing on failure and an empty list for an empty file, so they must
            ' check for Nothing.
            Return Nothing
        End Try
        Return output
    End Function

    Public Function FileSystem_GetFileListAsString(FolderPath As String, Optional WithExtention As Boolean = False) As String
        Try
            Dim FileLIst As String = ""
            For Each filePath In Directory.GetFiles(FolderPath)
                Dim FName As String = IIf(WithExtention, Path.GetFileName(filePath), Path.GetFileNameWithoutExtension(filePath))
                Console.WriteLine(FName)
                ' Every name, the last included, is followed by CRLF.
                FileLIst &= FName & vbCrLf
            Next
            Return FileLIst
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function FileSystem_GetFileListAsArray(FolderPath As String, Optional WithExtention As Boolean = False, Optional FilterExtention As String = "") As List(Of String)
        Try
            Dim FileLIst As New List(Of String)
            For Each filePath In Directory.GetFiles(FolderPath)
                Dim FName As String = IIf(WithExtention, Path.GetFileName(filePath), Path.GetFileNameWithoutExtension(filePath))
                If FilterExtention <> "" Then
                    ' Path.GetExtension includes the leading dot, so the filter must be given as
                    ' ".txt", not "txt".
                    If Path.GetExtension(filePath) = FilterExtention Then
                        Console.WriteLine(FName)
                        FileLIst.Add(FName)
                    Else
                        Console.WriteLine(FName + " Skipped")
                    End If
                Else
                    Console.WriteLine(FName)
                    FileLIst.Add(FName)
                End If

            Next
            Return FileLIst
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function FileSystem_RenameFilesInFolder(FolderPath As String, Prefix As String, Optional Postfix As String = "", Optional Extention As Boolean = True) As Boolean
        Try
            For Each File In Directory.GetFiles(FolderPath)
                Dim FName As String = Path.GetFileNameWithoutExtension(File)
                Dim ext As String = Path.GetExtension(File)
                ' Example: "a.txt" with prefix "x_" and postfix "_y" becomes "x_a_y.txt", or
                ' "x_a_y" when Extention is False.
                Dim NewFileName As String = Prefix & FName & Postfix & IIf(Extention, ext, "")

                ' RenameFile takes only the new name, so the file stays in the same folder.
                My.Computer.FileSystem.RenameFile(File, NewFileName)
                Console.WriteLine(NewFileName)
            Next
            Return True

        Catch ex As Exception
            ' Files renamed before a failure keep their new names, and the caller only gets False.
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns False when the folder is missing and CreateIfMissing is False, or when checking or
    ''' creating it throws.
    ''' </summary>
    Function CheckDirectory(Path As String, Optional CreateIfMissing As Boolean = True) As Boolean
        Try
            If My.Computer.FileSystem.DirectoryExists(Path) Then
                Return True
            Else
                If CreateIfMissing Then
                    My.Computer.FileSystem.CreateDirectory(Path)
                    Return True
                End If
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

End Module
