Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Xml

Imports SellatorBase.cTool.cJETmasterTP_V1x

Imports SellatorBase

Public Class ToolFileItems : Inherits List(Of Sellator.ToolFileItem)
    ''' <summary>
    ''' Friend constructor, so only code in this assembly creates the list.
    ''' </summary>
    Friend Sub New()
    End Sub
End Class

''' <summary>
''' Describes one tool file by its file name and location (local tools folder, USB directory or
''' server), and can delete it or copy it to another location.
''' </summary>
Public Class ToolFileItem
    Enum eToolFileType
        SellatorToolFile
        SellatorContainerFile
    End Enum
    Private m_Filename As String
    Private m_Location As eToolLocation
    Private m_ToolFileTyp As eToolFileType
    Private m_isOLD_JETmasterTP_Format As Boolean = False
    Private m_LastServerErrorText As String = ""

    ''' <summary>
    ''' The type comes from the extension alone. ".FTF" or ".XML" counts as a tool file, and any
    ''' other extension as a container file; ".XML" also marks the old V1 format, so "Drill.xml"
    ''' becomes a tool file in V1 format. With tlNone neither field is set, so the type stays
    ''' SellatorToolFile, the first enum member, and the V1 flag stays False.
    ''' </summary>
    Friend Sub New(ByVal Filename As String, ByVal Location As eToolLocation)
        m_Filename = Filename
        m_Location = Location
        If Location <> eToolLocation.tlNone Then
            Dim fi As New FileInfo(Filename)
            If fi.Extension.ToUpper = ".FTF" Or fi.Extension.ToUpper = ".XML" Then
                m_ToolFileTyp = eToolFileType.SellatorToolFile
                If fi.Extension.ToUpper = ".XML" Then
                    m_isOLD_JETmasterTP_Format = True
                End If
            Else
                m_ToolFileTyp = eToolFileType.SellatorContainerFile
            End If
            fi = Nothing
        End If
    End Sub

    Public ReadOnly Property ToolFileTyp() As eToolFileType
        Get
            Return m_ToolFileTyp
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' For example, an old-format "Drill.XML" is shown as "Drill (V1)".
        Return Toolname + IIf(m_isOLD_JETmasterTP_Format, " (V1)", "")
    End Function

    Public ReadOnly Property isPictureDirectoryExists() As Boolean
        Get
            ' Non-local entries give False without touching the disk.
            Return m_Location = eToolLocation.tlLocal AndAlso IO.Directory.Exists(Me.PictureDirectoryName)
        End Get
    End Property

    Public ReadOnly Property PictureDirectoryName() As String
        Get
            ' For a local "Drill.FTF" this is the tools path combined with "Drill"; other
            ' locations give an empty string.
            Return If(m_Location = eToolLocation.tlLocal, _
                      IO.Path.Combine(clsMain.ToolsPath.FullName, Me.Toolname), "")
        End Get
    End Property

    Public ReadOnly Property Toolname() As String
        Get
            ' Cuts off the last four characters, a dot plus a three-letter extension, so
            ' "Drill.FTF" gives "Drill"; a name shorter than four characters throws
            ' ArgumentOutOfRangeException.
            Return m_Filename.Substring(0, m_Filename.Length - 4)
        End Get
    End Property

    Public ReadOnly Property Filename() As String
        Get
            Return m_Filename
        End Get
    End Property

    Public ReadOnly Property Location() As eToolLocation
        Get
            Return m_Location
        End Get
    End Property

    ''' <summary>
    ''' Local and USB files are deleted from their directory. For tlServer nothing is deleted and
    ''' True is returned; any exception gives False.
    ''' </summary>
    Public Function Delete() As Boolean
        Dim srcDir As String = ""
        Try
            Select Case m_Location
                Case eToolLocation.tlLocal
                    srcDir = clsMain.ToolsPath.FullName
                Case eToolLocation.tlUSB
                    srcDir = clsMain.GetUSBDirName()
            End Select
            Select Case m_Location
                Case eToolLocation.tlLocal, eToolLocation.tlUSB
                    File.Delete(Path.Combine(srcDir, m_Filename))
                Case eToolLocation.tlServer
            End Select

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public ReadOnly Property LastServerErrorText() As String
        Get
            ' Empty after a successful upload, otherwise "(Server)" or "(RFID)" as set by CopyTo.
            Return m_LastServerErrorText.Trim
        End Get
    End Property

    ''' <summary>
    ''' Resolves an archive entry name below baseDir and throws if the result lies outside it. For
    ''' base "C:\T" and entry "..\x.ftf" the target is "C:\x.ftf", which lacks the prefix "C:\T\",
    ''' so an IOException is thrown. The added separator keeps "C:\T2" from matching "C:\T", and
    ''' case is ignored in the comparison.
    ''' </summary>
    Private Shared Function GetExtractPath(ByVal baseDir As String, ByVal entryName As String) As String
        Dim basePath As String = Path.GetFullPath(baseDir)
        Dim target As String = Path.GetFullPath(Path.Combine(basePath, entryName))
        Dim prefix As String = basePath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not target.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Entry outside of target directory: " & entryName)
        End If
        Return target
    End Function


    ''' <summary>
    ''' With CheckOnlyIfPossible, which is the default, it only reports whether the copy is allowed;
    ''' with False it performs the copy. Copying to the same location, or any exception, gives
    ''' False.
    ''' </summary>
    Public Function CopyTo(ByVal newLocation As eToolLocation, Optional ByVal CheckOnlyIfPossible As Boolean = True) As Boolean
        Try
            If newLocation = m_Location Then Return False
            Dim srcFile As String = ""
            Dim destName As String = ""
            Select Case m_Location
                Case eToolLocation.tlLocal
                    srcFile = Path.Combine(clsMain.ToolsPath.FullName, m_Filename)
                Case eToolLocation.tlUSB
                    srcFile = Path.Combine(clsMain.GetUSBDirName(), m_Filename)
            End Select
            Select Case newLocation
                Case eToolLocation.tlLocal
                    destName = Path.Combine(clsMain.ToolsPath.FullName, m_Filename)
                Case eToolLocation.tlUSB
                    destName = Path.Combine(clsMain.GetUSBDirName(), m_Filename)
                Case eToolLocation.tlServer
                    ' Server targets get a new temp file, which GetTempFileName creates empty on
                    ' disk.
                    destName = Path.GetTempFileName
            End Select


            ' Does ftf or fcf already exist?
            Dim fileExist As Boolean = False

            Dim existingName As String = ""

            ' Checks for the FTF or the FCF variant of the same tool at the target, so a tool file
            ' and a container of one tool are treated as the same file. String.Replace is
            ' case-sensitive, so only upper-case extensions are swapped.
            existingName = destName.Replace(".FCF", ".FTF")
            fileExist = File.Exists(existingName)
            If Not fileExist Then
                existingName = destName.Replace(".FTF", ".FCF")
                fileExist = File.Exists(existingName)
            End If

            If CheckOnlyIfPossible Then
                ' Removes the empty temp file again in check mode. The copy is allowed when no
                ' variant exists, and always when the target is the server.
                If newLocation = eToolLocation.tlServer AndAlso File.Exists(destName) Then File.Delete(destName)
                Return Not fileExist Or newLocation = eToolLocation.tlServer
            End If

            If fileExist Then
                ' The existing variant at the target is removed before the new file is written.
                File.Delete(existingName)
            End If

            ' -------Convert old JETmasterTP (Version 1.x) to new JETmasterTP (Version 2.x) 
            If Location = eToolLocation.tlUSB And m_isOLD_JETmasterTP_Format Then
                Dim tmp As String = destName.Replace(".XML", ".FTF")


                Dim valid As Boolean = clsMain.Base.Tools.ImportJETmasterV1ToolFile(New System.IO.FileInfo(srcFile))

                If valid Then
                    m_Filename = Toolname & ".FTF"
                    m_isOLD_JETmasterTP_Format = False
                    Return True
                Else
                    Return False
                End If


            End If

            If Location = eToolLocation.tlLocal And isPictureDirectoryExists _
                               And 0 = 1 Then

            ElseIf Location <> eToolLocation.tlLocal And ToolFileTyp = eToolFileType.SellatorContainerFile And 0 = 1 Then
                ' du narr... ein USB-Stick ist ein Verzeichnis, also brauchen wir gar nix aufzumachen!


            ElseIf Location <> eToolLocation.tlLocal And ToolFileTyp = eToolFileType.SellatorContainerFile _
                                              And 1 = 1 Then
                ' A container coming from the server is first downloaded into the temp file
                ' destName and opened from there; a USB container is opened in place.
                If Location = eToolLocation.tlServer Then
                    Dim res = clsMain.Base.ToolClient.GetToolFromServer(Filename, destName)
                End If

                Using containerFile As New ZipFile(If(Location = eToolLocation.tlServer, destName, srcFile))
                    ' Only the first file entry is extracted into the tools path, because Exit For
                    ' ends the loop after it; directory entries are skipped. The buffer size is
                    ' taken from the entry's Size.
                    For Each item As ZipEntry In containerFile
                        If item.IsFile Then
                            Using fi As Stream = containerFile.GetInputStream(item)
                                ' GetExtractPath keeps the written file inside the tools path.
                                Using fs As New FileStream(GetExtractPath(clsMain.ToolsPath.FullName, item.Name), FileMode.Create, FileAccess.Write)
                                    Dim tmp(item.Size - 1) As Byte
                                    fi.Read(tmp, 0, tmp.Length)
                                    fs.Write(tmp, 0, tmp.Length)
                                    fi.Close()
                                    fs.Close()
                                End Using
                            End Using
                            Exit For
                        End If
                    Next
                    containerFile.Close()
                End Using
                ' The downloaded temp container is deleted after extraction.
                If Location = eToolLocation.tlServer Then
                    If IO.File.Exists(destName) Then
                        File.Delete(destName)
                    End If
                End If


                Return True
            ElseIf Location = eToolLocation.tlServer And newLocation = eToolLocation.tlLocal Then
                ' Reached for server files that are not containers, because containers from
                ' non-local sources are handled by the branch above; the download result is
                ' returned.
                Return clsMain.Base.ToolClient.GetToolFromServer(Filename, destName)
            ElseIf Location = eToolLocation.tlLocal And newLocation = eToolLocation.tlServer Then
                ' The upload result is mapped to LastServerErrorText, and only Success returns
                ' True.
                Select Case clsMain.Base.ToolClient.SendToolToServer(Filename, srcFile)
                    Case ToolClient.eSendToServerResult.Success
                        m_LastServerErrorText = ""
                        Return True
                    Case ToolClient.eSendToServerResult.Undefined, ToolClient.eSendToServerResult.FailedCommonError
                        m_LastServerErrorText = "(Server)"
                        Return False
                    Case ToolClient.eSendToServerResult.FailedRFID
                        m_LastServerErrorText = "(RFID)"
                        Return False
                End Select

            Else
                ' All remaining source and target pairs are a plain file copy that overwrites the
                ' target.
                File.Copy(srcFile, destName, True)
                Return True

            End If

        Catch ex As Exception

        End Try


    End Function

End Class
