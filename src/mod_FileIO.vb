Imports System.IO
Namespace ArticleMarketingRobot
Module mod_FileIO
	''' <summary>
	''' Thin wrapper over File.Exists; the record routines below use it to choose between creating,
	''' rewriting or giving up on a file.
	''' </summary>
	Function FileExists(ByVal sFilename As String) As Boolean


        If Not File.Exists(sFilename) Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Function FolderExists(ByVal strPath As String) As Boolean
        ' GetAttr raises an error for a path it cannot read, and the handler then returns False
        ' without the error reaching the caller. The Directory bit is masked out, so a folder that
        ' is also hidden or read-only still matches.
        On Error GoTo NotFound
        If (GetAttr(strPath) And FileAttribute.Directory) = FileAttribute.Directory Then
            FolderExists = True
        Else
            FolderExists = False
        End If
NotFound:
    End Function

    ''' <summary>
    ''' Sets one property of the record whose header line reads "index: N", where properties are
    ''' "name: value" lines. The new content goes to a sibling .bac file, and CopyFile then puts it
    ''' in place of the original.
    ''' </summary>
    Public Sub UpdateFile_new(ByVal ai_index As Integer, ByVal as_property As String, ByVal as_value As String, ByVal as_path As String)

        Dim lb_found As Boolean
        Dim li_temp, li_index_found, li_last, li_first As Integer
        Dim ls_data As String
        Dim las_data() As String
        Dim lsr_file As StreamReader
        Dim lsw_file As StreamWriter
        Dim r As Integer

        If FileExists(as_path) Then
            lsr_file = New StreamReader(as_path)
            lsw_file = New StreamWriter(as_path & ".bac")

            'read file and store variables
            r = 0
            ' Every line is loaded into las_data, which grows by one element per line; r ends as
            ' the line count, and the decrement below turns it into the last valid index.
            Do While Not lsr_file.EndOfStream
                ReDim Preserve las_data(r)
                ls_data = lsr_file.ReadLine
                las_data(r) = ls_data
                r = r + 1
            Loop

            r = r - 1

            ' li_first is the line of the matching header, and li_last the record's last line: the
            ' one before the blank or "_properties_end" line that ends it, or the file's last line.
            ' With no matching header li_first stays past the end, so no line of another record is
            ' searched.
            li_first = r + 1
            li_last = r

            'find index
            For li_temp = 0 To r
                If las_data(li_temp) = "index: " & ai_index Then
                    li_first = li_temp
                End If

                If (las_data(li_temp) = "" Or InStr(1, las_data(li_temp), "_properties_end") > 0) And li_first < li_temp Then
                    li_last = li_temp - 1
                    Exit For
                End If
            Next

            'find property and change or set new one

            For li_temp = li_first To li_last
                ' The first line of the record that begins with "property:" is replaced whole by
                ' "property: value", and lb_found stops later lines from being rewritten. Example:
                ' property "title" with value "Cars" turns "title: Old" into "title: Cars".
                If InStr(1, las_data(li_temp), as_property & ":") = 1 And Not lb_found Then
                    las_data(li_temp) = as_property & ": " & as_value
                    lb_found = True
                End If
            Next

            ' After a replacement the whole array is written back. Otherwise the new property is
            ' written after the record's last line, followed by the lines after it. An existing
            ' empty file therefore ends up with only the property line and no header.
            If lb_found Then 'wrote data
                For li_temp = 0 To r
                    lsw_file.WriteLine(las_data(li_temp))
                Next
            Else
                ReDim Preserve las_data(r + 1)

                For li_temp = 0 To li_last
                    lsw_file.WriteLine(las_data(li_temp))
                Next
                lsw_file.WriteLine(as_property & ": " & as_value)
                For li_temp = li_last + 1 To r
                    lsw_file.WriteLine(las_data(li_temp))
                Next

            End If

            ' Both streams are closed before CopyFile, because it deletes the original and renames
            ' the .bac file, and both steps need the files free of open handles.
            lsr_file.Close()
            lsw_file.Close()

            CopyFile(as_path)

        Else

            ' A missing file is created as a new record: the index header followed by the single
            ' property line.
            lsw_file = New StreamWriter(as_path)

            lsw_file.WriteLine("index: " & CStr(ai_index))
            lsw_file.WriteLine(as_property & ": " & as_value)
            lsw_file.Close()

        End If


    End Sub

    ''' <summary>
    ''' Reads one property of the record with header "index: N", or of the whole file when N is -99.
    ''' Returns "!" when the file is missing or no line matches, so callers must test for that
    ''' marker rather than for an empty string.
    ''' </summary>
    Public Function GetFromFile_new(ByVal ai_index As Long, ByVal as_property As String, _
                                ByVal as_path As String) As String

        Dim ls_value As String
        Dim ll_temp As Long
        Dim lb_found As Boolean
        Dim li_temp, li_index_found, li_last, li_first As Integer

        Dim ll_test As Long
        Dim ls_data As String
        Dim las_data() As String
        Dim lsr_file As StreamReader

        Dim r As Integer

        If Not FileExists(as_path) Then

            Return "!"

        Else

            lsr_file = New StreamReader(as_path)

            r = 0

            Do While Not lsr_file.EndOfStream
                ReDim Preserve las_data(r)
                ls_data = lsr_file.ReadLine
                las_data(r) = ls_data
                r = r + 1
            Loop

            lsr_file.Close()

            r = r - 1

            ' A record without a "_properties_end" or blank line after it runs to the end of the file.
            ' An index with no header leaves li_first past the end, so nothing is found.
            li_first = r + 1
            li_last = r

            'find index
            For li_temp = 0 To r
                ' The header line sets li_first, and the scan stops at a "_properties_end" or blank
                ' line after it.
                If las_data(li_temp) = "index: " & ai_index Then
                    li_first = li_temp
                End If

                If (InStr(1, las_data(li_temp), "_properties_end") > 0 Or las_data(li_temp) = "") And li_first < li_temp Then
                    li_last = li_temp
                    Exit For
                End If
            Next

            If ai_index = -99 Then
                li_first = 0 : li_last = r
            End If


            'find property
            For li_temp = li_first To li_last
                ' Only a line that begins with the property name matches, because InStr must
                ' return 1. Mid starts two characters past the name to skip the colon, its length
                ' covers the rest of the line, and Trim drops the space. Example: "title: Cars"
                ' gives Mid from position 7, " Cars", returned as "Cars".
                ll_test = InStr(1, las_data(li_temp), as_property)
                If ll_test = 1 Then
                    ls_value = Mid(las_data(li_temp), Len(as_property) + 2, _
                                                Len(las_data(li_temp)) - ll_test)
                    lb_found = True
                    Exit For
                End If
            Next


            If lb_found Then
                Return Trim(ls_value)
            Else
                Return "!"
            End If

        End If

    End Function

    ''' <summary>
    ''' Puts the .bac copy in place of the file. The original is removed through KillFile and then
    ''' infile.bac is renamed. RenameFile takes a bare name, hence the split on backslashes to keep
    ''' only the last path part. infile.bac must exist, or the rename throws.
    ''' </summary>
    Public Sub CopyFile(ByVal infile As String)
        Dim sNewName As String
        Dim a() As String
        a = Split(Replace(infile, "/", "\"), "\") ''' Need to strip off the new name from path in infile
        sNewName = a(UBound(a))

        If FileExists(infile) = True Then
            KillFile((infile))
        End If

        'cleanup
        My.Computer.FileSystem.RenameFile(infile & ".bac", sNewName)

    End Sub
    ''' <summary>
    ''' Removes from the record with header "index: N" the lines that begin with the property name,
    ''' rewriting through a .bac file as UpdateFile_new does. Returns 1 after the rewrite, and the
    ''' default 0 when the file does not exist.
    ''' </summary>
    Public Function DeleteFromFile_new(ByVal ai_index As Integer, ByVal as_property As String, ByVal as_path As String) As Integer

        Dim ls_value As String
        Dim ll_temp As Long
        Dim lb_found As Boolean
        Dim li_temp, li_index_found, li_last, li_first As Integer

        Dim file_out As Integer
        file_out = FreeFile()

        Dim lb_reversed_write As Boolean

        Dim ll_test, ll_size As Long
        Dim ls_data As String
        Dim las_data() As String
        Dim lsr_file As StreamReader
        Dim lsw_file As StreamWriter
        Dim r As Integer

        If Not FileExists(as_path) Then
        Else

            lsr_file = New StreamReader(as_path)
            lsw_file = New StreamWriter(as_path & ".bac")

            'read file and store variables
            r = 0
            Do While Not lsr_file.EndOfStream
                ReDim Preserve las_data(r)
                ls_data = lsr_file.ReadLine
                las_data(r) = ls_data
                r = r + 1
            Loop
            lsr_file.Close()
            ll_size = r
            r = r - 1

            ' The record runs from its header to the blank line after it, or to the end of the
            ' file. With no matching header li_first stays past the end and every line is kept.
            li_first = r + 1
            li_last = r

            'find index
            For li_temp = 0 To r
                If las_data(li_temp) = "index: " & ai_index Then
                    li_first = li_temp
                End If

                If las_data(li_temp) = "" And li_first < li_temp Then
                    li_last = li_temp
                    Exit For
                End If
            Next

            ' Lines above the header are copied unchanged, the filter below applies to the record,
            ' and the trailing loop copies the lines after it.
            For li_temp = 0 To li_first - 1
                lsw_file.WriteLine(las_data(li_temp))
            Next

            For li_temp = li_first To li_last

                ' A line is kept unless it starts with the property name: InStr 0 means the name
                ' is absent, and above 1 means it appears later in the line. Example: deleting
                ' "title" drops "title: Cars" but keeps "subtitle: x". Every such line is dropped,
                ' not only the first.
                ll_test = InStr(1, las_data(li_temp), as_property)
                If ll_test = 0 Or ll_test > 1 Then
                    lsw_file.WriteLine(las_data(li_temp))
                End If
            Next

            For li_temp = li_last + 1 To ll_size - 1
                lsw_file.WriteLine(las_data(li_temp))
            Next

            lsw_file.Close()
            CopyFile(as_path)
            Return 1

        End If

    End Function


    ''' <summary>
    ''' Returns True after deleting the file, and also when there is nothing to delete. Any error
    ''' jumps to L0, which waits half a second before returning False, so the next attempt comes
    ''' after a pause.
    ''' </summary>
    Private Function DoKillFile(ByVal sKill As String) As Boolean
        ' Kill the specified name.  Return True/False.

        On Error GoTo L0
        If FileExists(sKill) Then Kill(sKill)
        Return True
L0:
        If Err.Number Then
            System.Threading.Thread.Sleep(500)
            Return False
        End If

    End Function

    Public Sub KillFile(ByVal sKill As String)
        'sKill the file.  Try several times before giving up.
        Dim b As Boolean
        Dim i As Integer

        Do
            b = DoKillFile(sKill)
            ' The counter grows only on failure. After three failed attempts b is forced to True,
            ' so the loop ends without raising and the file may still exist.
            If Not b Then i = i + 1
            If i >= 3 Then b = True
        Loop Until b
    End Sub

    ''' <summary>
    ''' Writes sText to sFile in the named encoding ("UTF-16" and the like), appending when bAppend is
    ''' set; with bCreateFolder the file's folder is made first when it is missing.
    ''' </summary>
    Public Sub WriteToFile(ByVal sFile As String, ByVal sText As String, ByVal bAppend As Boolean, ByVal sEncoding As String, ByVal bCreateFolder As Boolean)
        If bCreateFolder Then Directory.CreateDirectory(Path.GetDirectoryName(Replace(sFile, "\", Path.DirectorySeparatorChar)))
        Dim sw As New StreamWriter(sFile, bAppend, System.Text.Encoding.GetEncoding(sEncoding))
        sw.Write(sText)
        sw.Close()
    End Sub

    Public Function GetNumFiles(ByVal strFile As String) As Integer
        Dim strTemp As String
        Dim intCount As Integer

        intCount = 0
        ' Dir with a pattern returns the first matching name, and Dir() with no argument returns
        ' each next one. "." and ".." are not counted, and 0 is returned when nothing matches.
        strTemp = Dir(strFile, FileAttribute.Normal)
        Do Until strTemp = ""
            If strTemp <> "." And strTemp <> ".." Then
                intCount = intCount + 1
                strTemp = Dir()
            End If
        Loop
        Return intCount

    End Function

    Public Function GetFileWildcard(ByVal strFile As String) As String
        Dim strTemp As String
        Dim strResult As String = ""

        ' The first name matching the pattern is returned without its folder, or an empty string
        ' when nothing matches.
        strTemp = Dir(strFile, FileAttribute.Normal)

        Do Until strTemp = ""
            If strTemp <> "." And strTemp <> ".." Then
                strResult = strTemp
                Exit Do
            End If
        Loop

        Return strResult

    End Function

End Module
End Namespace
