' Loads default settings for eleven auto-feature objects (line, plane, circle, cylinder, round
' slot, sphere, square slot, edge, surface point, vector point and polygon) from a comma-separated
' parameter file. The file is found in one of two ways: from a path the caller passes, or from a
' "Parameters File" value under HKEY_CURRENT_USER. Both routes hand the objects ByRef to
' subImportTheIPDefaultsFile, which reads the file line by line. It assigns properties according
' to the section set by the latest NEWOBJECT line and a column offset set by a VERSION line. The
' path-based route keeps its last result in IPDDefaults and FileInfoLastImportedIPD, and parses
' the file again only when its write time changes. All failures are reported in message boxes: a
' missing file or missing configuration gives Nothing or False, while parse errors are shown by
' the parser itself and are not passed on to the caller.
Imports System.Windows
Imports Common.PCDInfo

''' <summary>
''' An instance carries state between calls through FileInfoLastImportedIPD and IPDDefaults, so
''' callers must reuse the same instance to get the caching of the path-based EinlesenDerIPDDatei. A
''' new instance always parses on its first call.
''' </summary>
Public Class IPDFile

    ''' <summary>
    ''' Supplies the localized message texts through Read_ResX, using the language code and a
    ''' resource name. Only the registry-based overload calls Make_ResX on it before reading; the
    ''' path-based overload calls Read_ResX directly.
    ''' </summary>
    Private locRes As New Localization.StringRes
    ''' <summary>
    ''' Only PcdRegistryVersionSubkey is read from it here. It forms the middle segment of the
    ''' registry path that holds the parameter file location.
    ''' </summary>
    Public m_PCDInfo As New ClsPCDInfo ' PC-DMIS-Infos

    ''' <summary>
    ''' FileInfo of the last file imported through the path-based overload. It is Nothing until the
    ''' first import. Its LastWriteTime is compared with the current file to decide whether the
    ''' cached IPDDefaults can be returned without parsing.
    ''' </summary>
    Property FileInfoLastImportedIPD As System.IO.FileInfo
    ''' <summary>
    ''' Result of the last path-based import. Each new parse puts a freshly constructed object here,
    ''' so references handed out earlier keep pointing at the older object and its values.
    ''' </summary>
    Property IPDDefaults As IPDDefaults


#Region "Methods"
    ''' <summary>
    ''' Reading IPD file 
    ''' </summary>
    ''' <param name="sLanguage"></param>
    ''' <returns>class IPDDefaults</returns>
    Public Shared Function ImportTheIPDFile(ByVal sLanguage As String) As IPDDefaults
        ' Shared and independent of any instance state. It builds an IPDDefaults with whatever the
        ' constructor assigns, reads no file and takes nothing from sLanguage.
        Return New IPDDefaults
    End Function

    ''' <summary>
    ''' Reading the IPD file
    ''' </summary>
    ''' <param name="IPDFileName"></param>
    ''' <param name="sLanguage"></param>
    ''' <returns>class IPDDefaults</returns>
    Public Function EinlesenDerIPDDatei(ByVal IPDFileName As String, ByVal sLanguage As String) As IPDDefaults
        Dim sMSG As String
        Dim fiDateinamen As System.IO.FileInfo
        Try
            ' Creating the FileInfo does not touch the disk. The Exists check below reads the file
            ' state, and that snapshot, including LastWriteTime, is the one stored for later
            ' comparisons.
            fiDateinamen = New IO.FileInfo(IPDFileName)
            If fiDateinamen.Exists = False Then
                ' The body text combines the quoted path with the localized FileNotFound text,
                ' shown under the msgFileNotFound heading. Example: a missing C:\a.txt produces
                ' "'C:\a.txt'" followed by that text on the next line.
                sMSG = "'" & IPDFileName & "'" & vbNewLine & locRes.Read_ResX(sLanguage, "FileNotFound")
                Windows.MessageBox.Show(locRes.Read_ResX(sLanguage, "msgFileNotFound") & ":" & vbNewLine & vbNewLine & sMSG, "Function EinlesenDerIPDDatei", MessageBoxButton.OK, MessageBoxImage.Error)
                ' A missing file leaves both cached members as they were, so a later call with an
                ' existing unchanged file can still be served from the cache.
                Return Nothing
            Else
                ' First import on this instance: there is no stored file information to compare
                ' against, so the file is always parsed.
                If FileInfoLastImportedIPD Is Nothing Then
                    ' A new object is created before parsing, so settings the file does not
                    ' mention keep the IPDDefaults constructor values rather than values left over
                    ' from an earlier file.
                    IPDDefaults = New IPDDefaults
                    IPDDefaults.IPDFilename = IPDFileName
                    ' VB passes these ByRef properties by copy-in and copy-out, so whatever the
                    ' parser leaves in the parameters ends up back in IPDDefaults. The parser
                    ' catches its own exceptions, so this call returns normally even when parsing
                    ' stopped partway, and the partly filled object is then cached and returned.
                    subImportTheIPDefaultsFile(IPDFileName, IPDDefaults.DefAutoLine, IPDDefaults.DefAutoPlane, IPDDefaults.DefAutoCircle, IPDDefaults.DefAutoCylinder, IPDDefaults.DefAutoRoundSlot, IPDDefaults.DefAutoSphere, IPDDefaults.DefAutoSquareSlot, IPDDefaults.DefAutoEdge, IPDDefaults.DefAutoSurfacePoint, IPDDefaults.DefAutoVectorPoint, IPDDefaults.DefAutoPolygon)
                    ' The file information is stored only after parsing, whether or not the parse
                    ' completed. The same file is therefore not read again until its write time
                    ' changes.
                    FileInfoLastImportedIPD = fiDateinamen
                    ' The returned reference is the same object held in IPDDefaults, so changes a
                    ' caller makes to it are also seen by later cache hits.
                    Return IPDDefaults
                Else
                    ' Only LastWriteTime decides reuse; the path itself is not compared. Example:
                    ' two calls with the same unchanged file parse it once, and both return the
                    ' same IPDDefaults instance.
                    If FileInfoLastImportedIPD.LastWriteTime = fiDateinamen.LastWriteTime Then
                        ' Cache hit: no file access beyond the Exists and LastWriteTime reads
                        ' above.
                        Return IPDDefaults
                    Else
                        ' The write time differs, so the object is rebuilt and the file parsed
                        ' again, in the same steps as the first-import branch. Both cached members
                        ' are replaced.
                        IPDDefaults = New IPDDefaults
                        IPDDefaults.IPDFilename = IPDFileName
                        subImportTheIPDefaultsFile(IPDFileName, IPDDefaults.DefAutoLine, IPDDefaults.DefAutoPlane, IPDDefaults.DefAutoCircle, IPDDefaults.DefAutoCylinder, IPDDefaults.DefAutoRoundSlot, IPDDefaults.DefAutoSphere, IPDDefaults.DefAutoSquareSlot, IPDDefaults.DefAutoEdge, IPDDefaults.DefAutoSurfacePoint, IPDDefaults.DefAutoVectorPoint, IPDDefaults.DefAutoPolygon)
                        FileInfoLastImportedIPD = fiDateinamen
                        Return IPDDefaults
                    End If
                End If
            End If
        Catch ex As Exception
            ' Reached only for exceptions raised outside the parser, such as an empty or malformed
            ' path string given to FileInfo. The no-file-defined texts are reused, and execution
            ' falls through to return Nothing.
            Windows.MessageBox.Show(locRes.Read_ResX(sLanguage, "msgNoIPDFileDefine"), locRes.Read_ResX(sLanguage, "msgNoIPDFileDefineCaption"), MessageBoxButton.OK, MessageBoxImage.Information)
        End Try
        ' Every successful branch returns earlier, so Nothing here always follows the caught
        ' exception above.
        Return Nothing
    End Function


    ''' <summary>
    ''' Auslesen der IPD Datei
    ''' </summary>
    ''' <param name="sLanguage">Last selected language in PC-DMIS</param>
    ''' <param name="oDefAutoLine">PCD auto measuretype Line</param>
    ''' <param name="oDefAutoPlane">PCD auto measuretype Plane</param>
    ''' <param name="oDefAutoCircle">PCD auto measuretype Circle</param>
    ''' <param name="oDefAutoCylinder">PCD auto measuretype Cylinder</param>
    ''' <param name="oDefAutoRoundslot">PCD auto measuretype Roundslot</param>
    ''' <param name="oDefAutoSphere">PCD auto measuretype Sphere</param>
    ''' <param name="oDefAutoSquareSlot">PCD auto measuretype Squareslot</param>
    ''' <param name="oDefAutoEdge">PCD auto measuretype Edge</param>
    ''' <param name="oDefAutoSurfacePoint">PCD auto measuretype Surface point</param>
    ''' <param name="oDefAutoVectorPoint">PCD auto measuretype Vector point</param>
    ''' <param name="oDefAutoPolygon">PCD auto measuretype Polygon</param>
    ''' <returns>bol</returns>
    Public Function EinlesenDerIPDDatei( _
        ByVal sLanguage As String, _
        ByRef oDefAutoLine As PCDAutoLine, _
        ByRef oDefAutoPlane As PCDAutoPlane, _
        ByRef oDefAutoCircle As PCDAutoCircle, _
        ByRef oDefAutoCylinder As PCDAutoCylinder, _
        ByRef oDefAutoRoundslot As PCDAutoRoundSlot, _
        ByRef oDefAutoSphere As PCDAutoSphere, _
        ByRef oDefAutoSquareSlot As PCDAutoSquareSlot, _
        ByRef oDefAutoEdge As PCDAutoEdge, _
        ByRef oDefAutoSurfacePoint As PCDAutoSurfacePoint, _
        ByRef oDefAutoVectorPoint As PCDAutoVectorPoint, _
        ByRef oDefAutoPolygon As PCDAutoPolygon) As Boolean

        ' This overload finds the file through the registry instead of taking a path. It fills the
        ' caller's objects directly and keeps no cache, and it returns True only when a
        ' configured, existing file was handed to the parser.
        Dim sIPDefault As String = ""
        Dim sMSG As String = ""

        ' Prepares the localization resources for sLanguage before any Read_ResX call in this
        ' method.
        locRes.Make_ResX(sLanguage)


        ' The path is relative to HKEY_CURRENT_USER, because IsKey and ReadValue both start from
        ' Registry.CurrentUser. The segment taken from m_PCDInfo selects the subkey, so a
        ' different value there reads a different "Parameters File" setting.
        Dim sRegPath As String = "Software\WAI\PC-DMIS\" & m_PCDInfo.PcdRegistryVersionSubkey & "\Planner"
        If IsKey(sRegPath) = True Then
            ' ReadValue returns an empty string when the value is missing or cannot be read. That
            ' routes to the no-file-defined message below instead of raising an error.
            sIPDefault = ReadValue(sRegPath, "Parameters File")

            If sIPDefault <> "" Then
                Dim fi As New System.IO.FileInfo(sIPDefault)
                ' A configured path that no longer exists is reported as an error and returns
                ' False. The parser is not called, so the caller's objects are left untouched.
                If fi.Exists = False Then
                    sMSG = "'" & sIPDefault & "'" & vbNewLine & locRes.Read_ResX(sLanguage, "FileNotFound")
                    Windows.MessageBox.Show(locRes.Read_ResX(sLanguage, "msgFileNotFound") & ":" & vbNewLine & vbNewLine & sMSG, "Function EinlesenDerIPDDatei", MessageBoxButton.OK, MessageBoxImage.Error)
                    Return False
                Else
                    ' The caller's objects are filled in place. Parse errors are shown inside the
                    ' parser and not passed back, so this method still returns True when parsing
                    ' stopped partway.
                    subImportTheIPDefaultsFile(sIPDefault, oDefAutoLine, oDefAutoPlane, oDefAutoCircle, oDefAutoCylinder, oDefAutoRoundslot, oDefAutoSphere, oDefAutoSquareSlot, oDefAutoEdge, oDefAutoSurfacePoint, oDefAutoVectorPoint, oDefAutoPolygon)
                End If
            Else
                ' The key exists but the value is empty or absent: the message is informational
                ' and the result is False.
                Windows.MessageBox.Show(locRes.Read_ResX(sLanguage, "msgNoIPDFileDefine"), locRes.Read_ResX(sLanguage, "msgNoIPDFileDefineCaption"), MessageBoxButton.OK, MessageBoxImage.Information)
                Return False
            End If
        Else
            ' The key itself could not be opened for any reason: the same informational message is
            ' shown and the result is False.
            Windows.MessageBox.Show(locRes.Read_ResX(sLanguage, "msgNoIPDFileDefine"), locRes.Read_ResX(sLanguage, "msgNoIPDFileDefineCaption"), MessageBoxButton.OK, MessageBoxImage.Information)
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' subImportTheIPDefaultsFile
    ''' </summary>
    ''' <param name="sIPDefault">IPD Datei</param>
    ''' <param name="oDefAutoLine">PCD auto measuretype Line</param>
    ''' <param name="oDefAutoPlane">PCD auto measuretype Plane</param>
    ''' <param name="oDefAutoCircle">PCD auto measuretype Circle</param>
    ''' <param name="oDefAutoCylinder">PCD auto measuretype Cylinder</param>
    ''' <param name="oDefAutoRoundslot">PCD auto measuretype Roundslot</param>
    ''' <param name="oDefAutoSphere">PCD auto measuretype Sphere</param>
    ''' <param name="oDefAutoSquareSlot">PCD auto measuretype Squareslot</param>
    ''' <param name="oDefAutoEdge">PCD auto measuretype Edge</param>
    ''' <param name="oDefAutoSurfacePoint">PCD auto measuretype Surface point</param>
    ''' <param name="oDefAutoVectorPoint">PCD auto measuretype Vector point</param>
    ''' <param name="oDefAutoPolygon">PCD auto measuretype Polygon</param>
    Public Sub subImportTheIPDefaultsFile( _
       ByVal sIPDefault As String, _
       ByRef oDefAutoLine As PCDAutoLine, _
       ByRef oDefAutoPlane As PCDAutoPlane, _
       ByRef oDefAutoCircle As PCDAutoCircle, _
       ByRef oDefAutoCylinder As PCDAutoCylinder, _
       ByRef oDefAutoRoundslot As PCDAutoRoundSlot, _
       ByRef oDefAutoSphere As PCDAutoSphere, _
       ByRef oDefAutoSquareSlot As PCDAutoSquareSlot, _
       ByRef oDefAutoEdge As PCDAutoEdge, _
       ByRef oDefAutoSurfacePoint As PCDAutoSurfacePoint, _
       ByRef oDefAutoVectorPoint As PCDAutoVectorPoint, _
       ByRef oDefAutoPolygon As PCDAutoPolygon)

        ' Parsing rules: field 0 of each line is the key. NEWOBJECT lines switch the current
        ' section. Most value keys copy field 5, or field 6 after a "VERSION,2" line, into the
        ' object belonging to that section. Objects whose section never appears keep their
        ' incoming values.
        Dim NumofLines As Integer 'lines counted in the file
        Try
            Dim SplitStr As String() 'array

            Dim sSection As String = ""
            ' Column offset for values. It stays 0 unless a VERSION line carrying 2 is read; after
            ' that every value comes from index 6 instead of 5. It affects only the lines after
            ' the VERSION line, so that line must come before the values it governs.
            Dim StepPart As Integer = 0 'Factor to add to find the value

            ' FileMode.Open with read access makes a missing or locked file throw here. The catch
            ' at the end of the method turns that into a warning box.
            Dim fsr As New IO.FileStream(sIPDefault, IO.FileMode.Open, IO.FileAccess.Read)
            Dim reader As New IO.StreamReader(fsr)

            Do Until IsNothing(reader.ReadLine)
                NumofLines += 1
            Loop
            reader.Close()
            fsr.Close()

            ' The file is opened a second time so that the parsing pass starts at the beginning;
            ' the first reader was read to its end while counting lines.
            fsr = New IO.FileStream(sIPDefault, IO.FileMode.Open, IO.FileAccess.Read)
            reader = New IO.StreamReader(fsr)

            Dim row As Integer = 0 'Row to process

            'Reading line by line until end
            Do While reader.Peek() <> -1

                row += 1

                Dim sLine As String = reader.ReadLine()

                ' Echoes each raw line to the console; this has no effect on parsing.
                Console.WriteLine(sLine)         ' Print out the row

                ' Fields are split at every comma. Example: "COORD_TYPE,1=1,a,b,c,2" gives six
                ' fields, with index 5 = "2". An empty line gives one empty field, which matches
                ' no key. A line too short for the index it needs throws IndexOutOfRangeException,
                ' which ends the whole parse.
                SplitStr = sLine.Split(","c)  'new delimited array

                ' Dispatch is on the exact text of field 0. Keys not listed here are read and
                ' ignored, so unknown lines do no harm.
                Select Case SplitStr(0)
                    Case "VERSION"
                        ' CInt throws on non-numeric text, which aborts the parse. Any version
                        ' other than 2 leaves the offset unchanged. Example: "VERSION,2" sets
                        ' StepPart to 1.
                        If CInt(SplitStr(1)) = 2 Then
                            StepPart = 1
                        End If
                    Case "NEWOBJECT"
                        ' The section named here applies to every following line until the next
                        ' NEWOBJECT. Key lines before the first NEWOBJECT see an empty section and
                        ' match no object.
                        sSection = SplitStr(1)
                    ' Edge, surface-point and vector-point sections have no target for this key,
                    ' so their lines are skipped.
                    Case "DISPLAY_HITS"
                        Select Case sSection
                            Case "AUTO_LINE"
                                ' Pattern for the *_TYPE-like keys: the field is converted with
                                ' CInt and one is added, so file value 0 is stored as 1 and 1 as
                                ' 2. Example after VERSION 2: "DISPLAY_HITS,1=1,a,b,c,d,1" reads
                                ' index 6 and stores 2.
                                oDefAutoLine.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_PLANE"
                                oDefAutoPlane.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Display_Hits = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    ' Unlike DISPLAY_HITS, this key also reaches the edge, surface and vector
                    ' sections. Each section name maps to exactly one object.
                    Case "SHOW_DETAILS"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_PLANE"
                                oDefAutoPlane.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_VECTOR_FEATURE"
                                oDefAutoVectorPoint.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Show_Details = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    Case "DISPLAY_ADVANCED_PARAMETERS"
                        Select Case sSection
                            Case "LASER_CYLINDER_FEATURE"
                            Case "LASER_SLOT_SQUARE_FEATURE"
                            Case "LASER_SLOT_ROUND_FEATURE"
                            Case "LASER_SPHERE_FEATURE"
                            Case "LASER_SURFACE_POINT_FEATURE"
                            Case "LASER_EDGE_POINT_FEATURE"
                        End Select
                    ' All eleven objects have a target for this key, each with the same +1 shift.
                    Case "COORD_TYPE"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_PLANE"
                                oDefAutoPlane.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_VECTOR_FEATURE"
                                oDefAutoVectorPoint.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Coord_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    ' Only the two point sections have a snap setting. In any other section the
                    ' line is read but nothing is stored.
                    Case "SNAP_TYPE"
                        If sSection = "AUTO_SURFACE_FEATURE" Then
                            oDefAutoSurfacePoint.Snap_Type = CInt(SplitStr(5 + StepPart)) + 1
                        ElseIf sSection = "AUTO_VECTOR_FEATURE" Then
                            oDefAutoVectorPoint.Snap_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    Case "DISPLAY_TYPE"
                        If sSection = "AUTO_PLANE" Then
                            oDefAutoPlane.Display_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    Case "MEASURE_ORDER_TYPE"
                        If sSection = "AUTO_EDGE_FEATURE" Then
                            oDefAutoEdge.Measure_Order_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    Case "SLOT_MIN_MAX_TYPE"
                        If sSection = "AUTO_SQUARE_SLOT" Then
                            oDefAutoSquareSlot.Slot_MinMax_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    Case "THEOBF_TYPE"
                        ' The condition reads field 5 regardless of StepPart, while the value
                        ' comes from 5 + StepPart. With StepPart 0 a stored value is therefore
                        ' always 1 + 1 = 2. With StepPart 1 field 5 must still be "1", and the
                        ' stored value comes from field 6.
                        If SplitStr(5) = "1" AndAlso sSection = "AUTO_CYLINDER" Then
                            oDefAutoCylinder.TheoBF_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    Case "BOUND_TYPE"
                        If sSection = "AUTO_LINE" Then
                            oDefAutoLine.Bound_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    Case "FINDHOLE_TYPE"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.FoundHole_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.FoundHole_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.FoundHole_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.FoundHole_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.FoundHole_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    Case "CIRC_TYPE"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Circ_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Circ_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Circ_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    Case "BF_MATH_TYPE"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.BF_Math_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.BF_Math_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.BF_Math_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    Case "MOVE_TYPE"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_PLANE"
                                oDefAutoPlane.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_VECTOR_FEATURE"
                                oDefAutoVectorPoint.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Move_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    ' Values for this and the other F_ keys, as well as N_HITS, N_ROWS, INIT_HITS,
                    ' PERM_HITS, MEAS_ANGLE and the angle keys, are assigned as raw field text
                    ' with no +1 shift. Any conversion depends on the declared type of the target
                    ' property.
                    Case "F_AUTOMOVE"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_PLANE"
                                oDefAutoPlane.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_VECTOR_FEATURE"
                                oDefAutoVectorPoint.F_AutoMove = SplitStr(5 + StepPart)
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.F_AutoMove = SplitStr(5 + StepPart)
                        End Select
                    Case "READPOS_TYPE"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.ReadPos_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.ReadPos_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.ReadPos_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.ReadPos_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.ReadPos_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    Case "USEPIN_TYPE"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.UsePin_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.UsePin_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.UsePin_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    ' Hit counts keep the file's number unchanged, so a field "5" is stored as
                    ' "5", in contrast to the +1 shift applied to the type keys. Line, plane,
                    ' circle, cylinder, round slot, sphere and polygon sections have a target
                    ' here.
                    Case "N_HITS"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.N_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_PLANE"
                                oDefAutoPlane.N_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.N_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.N_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.N_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.N_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.N_Hits = SplitStr(5 + StepPart)
                        End Select
                    ' Only plane, cylinder and sphere sections take a row count; lines in other
                    ' sections are ignored.
                    Case "N_ROWS"
                        Select Case sSection
                            Case "AUTO_PLANE"
                                oDefAutoPlane.N_Rows = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.N_Rows = SplitStr(5 + StepPart)
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.N_Rows = SplitStr(5 + StepPart)
                        End Select
                    Case "INIT_HITS"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Init_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Init_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Init_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Init_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Init_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Init_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.Init_Hits = SplitStr(5 + StepPart)
                        End Select
                    Case "PERM_HITS"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.Perm_Hits = SplitStr(5 + StepPart)
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Perm_Hits = SplitStr(5 + StepPart)
                        End Select
                    ' Round slot only; the angle text is stored unchanged.
                    Case "MEAS_ANGLE"
                        If sSection = "AUTO_ROUND_SLOT" Then
                            oDefAutoRoundslot.Meas_Angle = SplitStr(5 + StepPart)
                        End If
                    Case "AUTO_ONERROR_TYPE"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Auto_Onerror_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Auto_Onerror_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Auto_Onerror_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Auto_Onerror_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Auto_Onerror_Type = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Auto_Onerror_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                    ' Field 1 selects which thickness a line sets. "0=1" or "1=1" sets the general
                    ' Thickness_Type of the current section, "2=1" sets the edge thickness of an
                    ' edge feature, and any other field 1 value is ignored.
                    Case "THICKNESS_TYPE"
                        'Liest alle Werte, wenn der Schlüssel vorhanden ist
                        If SplitStr(1) = "1=1" Or SplitStr(1) = "0=1" Then
                            Select Case sSection
                                Case "AUTO_LINE"
                                    oDefAutoLine.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_PLANE"
                                    oDefAutoPlane.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_CIRCLE"
                                    oDefAutoCircle.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_CYLINDER"
                                    oDefAutoCylinder.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_EDGE_FEATURE"
                                    oDefAutoEdge.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_SPHERE"
                                    oDefAutoSphere.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_SQUARE_SLOT"
                                    oDefAutoSquareSlot.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_ROUND_SLOT"
                                    oDefAutoRoundslot.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_SURFACE_FEATURE"
                                    oDefAutoSurfacePoint.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_VECTOR_FEATURE"
                                    oDefAutoVectorPoint.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                                Case "AUTO_POLYGON"
                                    oDefAutoPolygon.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                            End Select
                        ElseIf SplitStr(1) = "2=1" Then
                            ' For a round slot, a "2=1" line writes the same Thickness_Type as a
                            ' "1=1" line. Whichever of the two comes later in the section wins.
                            If sSection = "AUTO_EDGE_FEATURE" Then
                                oDefAutoEdge.EdgeThickness_type = CInt(SplitStr(5 + StepPart)) + 1
                            ElseIf sSection = "AUTO_ROUND_SLOT" Then
                                oDefAutoRoundslot.Thickness_Type = CInt(SplitStr(5 + StepPart)) + 1
                            End If
                        End If
                    ' Same field 1 selector as THICKNESS_TYPE, without the +1 shift. With "2=1"
                    ' only the edge section stores a value, into F_EdgeThickness; round slots
                    ' ignore such lines here.
                    Case "F_THICKNESS"
                        'Liest alle Werte, wenn der Schlüssel vorhanden ist
                        If SplitStr(1) = "1=1" Or SplitStr(1) = "0=1" Then
                            Select Case sSection
                                Case "AUTO_LINE"
                                    oDefAutoLine.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_PLANE"
                                    oDefAutoPlane.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_CIRCLE"
                                    oDefAutoCircle.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_CYLINDER"
                                    oDefAutoCylinder.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_EDGE_FEATURE"
                                    oDefAutoEdge.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_ROUND_SLOT"
                                    oDefAutoRoundslot.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_SPHERE"
                                    oDefAutoSphere.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_SQUARE_SLOT"
                                    oDefAutoSquareSlot.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_SURFACE_FEATURE"
                                    oDefAutoSurfacePoint.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_VECTOR_FEATURE"
                                    oDefAutoVectorPoint.F_Thickness = SplitStr(5 + StepPart)
                                Case "AUTO_POLYGON"
                                    oDefAutoPolygon.F_Thickness = SplitStr(5 + StepPart)
                            End Select
                        ElseIf SplitStr(1) = "2=1" Then
                            If sSection = "AUTO_EDGE_FEATURE" Then
                                oDefAutoEdge.F_EdgeThickness = SplitStr(5 + StepPart)
                            End If
                        End If
                    ' Writes the same property as THICKNESS_TYPE with "2=1", so within an edge
                    ' section the later of the two lines wins.
                    Case "THICKNESS_TYPE_EDGE"
                        If sSection = "AUTO_EDGE_FEATURE" Then
                            ' The addition happens inside CInt: VB converts the text to a number
                            ' before adding, so "0" still becomes 1 and "2" becomes 3, the same
                            ' result as the other type keys.
                            oDefAutoEdge.EdgeThickness_type = CInt(SplitStr(5 + StepPart) + 1)
                        End If
                    ' Writes the same property as F_THICKNESS with "2=1" in an edge section; the
                    ' later line wins.
                    Case "F_THICKNESS_EDGE"
                        If sSection = "AUTO_EDGE_FEATURE" Then
                            oDefAutoEdge.F_EdgeThickness = SplitStr(5 + StepPart)
                        End If
                    ' Line and vector-point sections have no spacer target; every other section
                    ' with a case here stores the raw text.
                    Case "F_SPACER"
                        Select Case sSection
                            Case "AUTO_PLANE"
                                oDefAutoPlane.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.F_Spacer = SplitStr(5 + StepPart)
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.F_Spacer = SplitStr(5 + StepPart)
                        End Select
                    ' Only circle, cylinder and polygon sections carry a pitch value.
                    Case "F_PITCH"
                        Select Case sSection
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.F_Pitch = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.F_Pitch = SplitStr(5 + StepPart)
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.F_Pitch = SplitStr(5 + StepPart)
                        End Select
                    Case "F_DEPTH"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.F_Depth = SplitStr(5 + StepPart)
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.F_Depth = SplitStr(5 + StepPart)
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.F_Depth = SplitStr(5 + StepPart)
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.F_Depth = SplitStr(5 + StepPart)
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.F_Depth = SplitStr(5 + StepPart)
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.F_Depth = SplitStr(5 + StepPart)
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.F_Depth = SplitStr(5 + StepPart)
                        End Select
                    Case "F_INDENT"
                        If sSection = "AUTO_EDGE_FEATURE" Then
                            oDefAutoEdge.F_Indent = SplitStr(5 + StepPart)
                        End If
                    Case "F_CORNER_RADIUS"
                        If sSection = "AUTO_SQUARE_SLOT" Then
                            oDefAutoSquareSlot.F_Corner_Radius = SplitStr(5 + StepPart)
                        End If
                    Case "PATTERN_TYPE"
                        If sSection = "AUTO_PLANE" Then
                            oDefAutoPlane.Pattern_Type = CInt(SplitStr(5 + StepPart)) + 1
                        End If
                    ' Sphere only. Field 1 "1=1" fills Start_Ang and "2=1" fills Start_Ang2; other
                    ' field 1 values are skipped. END_ANG below follows the same scheme for
                    ' End_Ang and End_Ang2.
                    Case "START_ANG"
                        If sSection = "AUTO_SPHERE" Then
                            Select Case (SplitStr(1))
                                Case "1=1"
                                    oDefAutoSphere.Start_Ang = SplitStr(5 + StepPart)
                                Case "2=1"
                                    oDefAutoSphere.Start_Ang2 = SplitStr(5 + StepPart)
                            End Select
                        End If
                    Case "END_ANG"
                        If sSection = "AUTO_SPHERE" Then
                            Select Case (SplitStr(1))
                                Case "1=1"
                                    oDefAutoSphere.End_Ang = SplitStr(5 + StepPart)
                                Case "2=1"
                                    oDefAutoSphere.End_Ang2 = SplitStr(5 + StepPart)
                            End Select
                        End If
                    ' Shifted by +1 like the other type keys. The vector-point section has no
                    ' target for this key.
                    Case "VOID_DETECT"
                        Select Case sSection
                            Case "AUTO_LINE"
                                oDefAutoLine.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_PLANE"
                                oDefAutoPlane.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CIRCLE"
                                oDefAutoCircle.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_CYLINDER"
                                oDefAutoCylinder.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_EDGE_FEATURE"
                                oDefAutoEdge.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_ROUND_SLOT"
                                oDefAutoRoundslot.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SPHERE"
                                oDefAutoSphere.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SQUARE_SLOT"
                                oDefAutoSquareSlot.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_SURFACE_FEATURE"
                                oDefAutoSurfacePoint.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                            Case "AUTO_POLYGON"
                                oDefAutoPolygon.Void_Detect = CInt(SplitStr(5 + StepPart)) + 1
                        End Select
                End Select
            Loop
            'Closing time
            reader.Close()
            fsr.Close()

        Catch ex As Exception
            ' Any failure ends parsing at the offending line and shows the exception text as a
            ' warning: a missing file, a short line, non-numeric text in CInt or a failed
            ' conversion on assignment. Properties set before that line keep their new values, and
            ' the exception does not reach the caller.
            Windows.MessageBox.Show(ex.Message, My.Application.Info.ProductName & vbNewLine & vbNewLine & "subImportTheIPDefaultsFile", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Prüft ob eine Registry-Eintrag oder Schlüssel vorhanden ist.
    ''' </summary>
    ''' <param name="sKey">Registry-Schlüssel mit Pfad</param>
    ''' <returns>Boolean</returns>
    Public Function IsKey(ByVal sKey As String) As Boolean
        ' Paths are resolved under HKEY_CURRENT_USER only; no other hive is searched.
        Dim regCU As Microsoft.Win32.RegistryKey
        regCU = Microsoft.Win32.Registry.CurrentUser

        Try
            ' OpenSubKey returns Nothing for a missing key, and calling Close on Nothing throws. A
            ' missing key and any access error both end in the catch and give False. The key is
            ' requested with write access (second argument True) and closed at once.
            regCU.OpenSubKey(sKey, True).Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Mit GetValue() Registry Values in REG_SZ lesen, rückgabe als string.
    ''' </summary>
    ''' <param name="sKey">Registry-Schlüssel mit Pfad</param>
    ''' <param name="sEntry">Registry-Eintrag</param>
    ''' <returns>string</returns>
    Public Function ReadValue(ByVal sKey As String, ByVal sEntry As String) As String
        Dim regCU As Microsoft.Win32.RegistryKey
        ' Like IsKey, this reads only under HKEY_CURRENT_USER and opens the key with write access.
        regCU = Microsoft.Win32.Registry.CurrentUser

        Try
            Dim regKey As Microsoft.Win32.RegistryKey = regCU.OpenSubKey(sKey, True)
            ' GetValue returns Nothing for an absent value, and ToString on it throws. A missing
            ' key, a missing value and an access error therefore all return an empty string.
            ' Values that are not strings come back through ToString, so a DWORD of 5 is returned
            ' as "5".
            Return regKey.GetValue(sEntry).ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region
End Class
