Imports System.IO
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

' The parts of 006 whose whole path names no WPF type: every reader entry (Einlesen_CSVDatei,
' NORRALOR_CSV.Einlesen, the dictionary readers) and the ClsCSVFeature constructor show their errors
' in a WPF MessageBox and cannot run under Mono.
Public Class ProcessINSFileTests

    ' PMPAlnAxis reads the RPS alignment axes of a feature from its TXT comment lines.
    <Fact>
    Public Sub RPSCommentLineGivesItsAlignmentAxes()
        Dim txt As New CSV_TXT()
        txt.Items.Add("no alignment here")
        txt.Items.Add("RPS(3)[Fx|Fz|fy]")
        Dim axis As New PMPAlnAxis()
        Assert.True(axis.ReadRPSInformationsFromCommentLines(txt))
        Assert.True(axis.X And axis.Z And axis.fy)
        Assert.False(axis.Y Or axis.fx Or axis.fz)
        Assert.Equal("RPS(3)[Fx|Fz|fy]", axis.RPSAlignmentComment)
        Assert.False(axis.IsNebenRPSFeatureInSymmetriepunkt)
    End Sub

    ' RPS numbers 21 to 49 mark a side RPS feature in a symmetry point.
    <Fact>
    Public Sub RPSNumberFrom21To49MarksASideRPS()
        Dim txt As New CSV_TXT()
        txt.Items.Add("RPS(23)[Hy]")
        Dim axis As New PMPAlnAxis()
        Assert.True(axis.ReadRPSInformationsFromCommentLines(txt))
        Assert.True(axis.IsNebenRPSFeatureInSymmetriepunkt)
        Assert.True(axis.Y)
    End Sub

    <Fact>
    Public Sub CommentLinesWithoutRPSGiveNoAlignment()
        Dim txt As New CSV_TXT()
        txt.Items.Add("Fxyz")
        Dim axis As New PMPAlnAxis()
        Assert.False(axis.ReadRPSInformationsFromCommentLines(txt))
        Assert.False(axis.X Or axis.Y Or axis.Z)
    End Sub

    ' A tolerance group keeps one tolerance per type.
    <Fact>
    Public Sub ToleranceOfATypeAlreadyInTheGroupIsNotAddedAgain()
        Dim tols As New CSV_TOLS()
        tols.Add(New CSV_TOL With {.Name = "T1", .Type = "/POS"})
        tols.Add(New CSV_TOL With {.Name = "T2", .Type = "/POS"})
        tols.Add(New CSV_TOL With {.Name = "T3", .Type = "/GR"})
        Assert.Equal({"T1", "T3"}, tols.Select(Function(t) t.Name).ToArray())
    End Sub

    ' The header object is saved and loaded as XML.
    <Fact>
    Public Sub FileHeaderIsSavedAndLoadedAsXml()
        Dim file As String = Path.GetTempFileName()
        Try
            Dim header As New oCSVFileHeader With {.Inspectionplan = "PLAN_4711", .LanromexPartNo = "J1BB-123", .LanromexIsOldAssembly = True}
            header.XMLSerialize(file)
            Assert.Contains("<Inspectionplan>PLAN_4711</Inspectionplan>", IO.File.ReadAllText(file))
            Dim loaded As oCSVFileHeader = oCSVFileHeader.XmlDeserialize(file)
            Assert.Equal("PLAN_4711", loaded.Inspectionplan)
            Assert.Equal("J1BB-123", loaded.LanromexPartNo)
            Assert.True(loaded.LanromexIsOldAssembly)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' The plan-import settings are saved and loaded as XML.
    <Fact>
    Public Sub PlanPropertiesAreSavedAndLoadedAsXml()
        Dim file As String = Path.GetTempFileName()
        Try
            Dim props As New AudiplanProperties With {.Suchabstand = 2.5, .Durchmesser = 8.0}
            AudiplanProperties.XMLSerializeToFile(file, props)
            Dim loaded As AudiplanProperties = AudiplanProperties.XMLDeserializeFromFile(file)
            Assert.Equal(2.5, loaded.Suchabstand)
            Assert.Equal(8.0, loaded.Durchmesser)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' Five alignment iterations, the default, come back as five after saving and loading.
    <Fact>
    Public Sub DefaultIterationCountSurvivesSaveAndLoad()
        Dim file As String = Path.GetTempFileName()
        Try
            AudiplanProperties.XMLSerializeToFile(file, New AudiplanProperties With {.Iterationen = 5})
            Assert.Equal(5, AudiplanProperties.XMLDeserializeFromFile(file).Iterationen)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' Strips every control character (tab included) from an inspection file in place and keeps
    ' its lines.
    <Fact>
    Public Sub CleaningAFileDropsControlCharactersAndKeepsTheLines()
        Dim file As String = Path.GetTempFileName()
        Try
            IO.File.WriteAllText(file, "PT,P1" & vbTab & ",1.0" & ChrW(1) & vbCrLf & "CIR,H1,2.0" & vbCrLf)
            Call New ClsCSVFeatures().SubCleanCSVDatei(file)
            Assert.Equal({"PT,P1,1.0", "CIR,H1,2.0"}, IO.File.ReadAllLines(file))
            Assert.False(IO.File.Exists(file & "_tmp"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' The direction-of-check letter of a Lanromex ID names the axes its level and K-field columns
    ' belong to: P is X and Y, F is Y and Z, a single letter only its own axis.
    <Fact>
    Public Sub LanromexDirectionOfCheckNamesTheCheckedAxes()
        Dim axes = Function(letter As String)
                       Dim id As New ClsLanromexIDAttributes() With {.DirectionOfCheck = letter}
                       Return {id.IsXInDirectionOfCheck(), id.IsYInDirectionOfCheck(), id.IsZInDirectionOfCheck()}
                   End Function
        Assert.Equal({True, True, False}, axes("P"))
        Assert.Equal({False, True, True}, axes("F"))
        Assert.Equal({True, True, True}, axes("A"))
        Assert.Equal({False, False, True}, axes("Z"))
    End Sub

    ' The settings are saved as XML with the company by name (the converter's settings file).
    <Fact>
    Public Sub SettingsAreSavedAsXmlWithTheCompanyByName()
        Dim file As String = Path.GetTempFileName()
        Try
            Dim settings As New oCSVSettings With {.Firma = Common.CommonEnumerations.ENUM_COMPANIES.CATIA}
            settings.XMLSerialize(file)
            Dim xml = XDocument.Load(file)
            Assert.Equal("oCSVSettings", xml.Root.Name.LocalName)
            Assert.Equal("CATIA", xml.Root.Element("Firma").Value)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
