Imports System.IO
Imports Common.CommonEnumerations
Imports Common.Localization.CSVConverterView.ViewModel
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports IppDMSServiceLibraryNS.IppDMSwh
Imports PCDLRN
Imports Xunit

' An I++ DMS plan (IppDmsPlanWrite.xml: round holes H1 and H2, surface points SP1 and SP2, characteristics on H1 and
' SP1) opened as 030's Command_ImportIppDms does, all marked, and written as its WriteToPP does, with the company the
' settings start with (none).
Public Class IppDmsPlanWriteTests

    ''' <summary>
    ''' Reads the plan into features, orders them for execution, marks every one, writes them all at
    ''' the cursor of a new part program, then reads the program back to check each element's type,
    ''' H1's position and every dimension axis.
    ''' </summary>
    <WhereWpfLoadsFact>
    Public Sub EveryElementIsWrittenWithTheDimensionsOfItsCharacteristics()
        Dim dir As String = Path.GetDirectoryName(GetType(IppDmsPlanWriteTests).Assembly.Location)
        Dim planFile As String = Path.Combine(dir, "IppDmsPlanWrite.xml")
        ' An empty IPD file is written next to the test assembly, so the IPD read below has a file
        ' and yields the auto element defaults the writer takes.
        Dim settings As New oCSVSettings() With {.IPDFileName = Path.Combine(dir, "Empty.ipd")}
        File.WriteAllText(settings.IPDFileName, "")
        ' 030's App holds the texts as resource "AppLocalize"; 008's writer takes them from there.
        If Windows.Application.Current Is Nothing Then
            ' Only one WPF Application can be made per domain; the first one becomes
            ' Application.Current, which is why it is made only when none exists.
            Dim app As New Windows.Application()
        End If
        Dim localize As New Localize("gb")
        Windows.Application.Current.Resources("AppLocalize") = localize
        Dim features As New ClsCSVFeatures(settings, localize)
        features.IppDmsPlan = IPlan.LoadFromFile(planFile)
        Assert.True(features.Einlesen_FromIppDmsPlan(planFile, features, settings, ENUM_OPERATION.IMPORT_IPPDMS))
        features.Operation = ENUM_OPERATION.IMPORT_IPPDMS
        Dim worker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        Dim e As New ComponentModel.DoWorkEventArgs(Nothing)
        features.Create_TheExecutionOrderedLists(worker, e)
        ' Every feature and operation in execution order is wrapped in a presenter; marking each
        ' one means nothing in the plan is skipped by the write.
        Dim presenters = features.AllCSVFeaturesAndOperationsInExecutionOrder.Select(Function(f) New CSVConverter.Viewmodel.Base.ViewModelBase_Feature(f)).ToList()
        For Each p In presenters
            p.FeatureOrOperation.IsMarkedForWriteIt = True
        Next

        Dim pcd As New Application()
        Dim cmds = pcd.ActivePartProgram.Commands
        ' The writer starts at the program's current command and adds behind it.
        Dim cmd = cmds.CurrentCommand
        Dim ipd As IPDDefaults = New IPDFile().EinlesenDerIPDDatei(settings.IPDFileName, "gb")
        features.IPDDefaults = ipd
        Dim writer As New ClsWriteFeaturesToPP("gb", Nothing, pcd, cmds, cmd, settings.IsWriteGroups, Nothing, Nothing,
                                               ipd.DefAutoLine, ipd.DefAutoPlane, ipd.DefAutoCircle, ipd.DefAutoCylinder, ipd.DefAutoEdge,
                                               ipd.DefAutoRoundSlot, ipd.DefAutoSphere, ipd.DefAutoSquareSlot, ipd.DefAutoSurfacePoint,
                                               ipd.DefAutoVectorPoint, ipd.DefAutoPolygon,
                                               features, settings.IsWriteLabels, settings.IsWriteCSVGroup, worker,
                                               settings.IsXMLFileAskedFor, CInt(settings.Suchlauf1))
        writer.Schreibe_CSVFeaturesInsMessprogramm(presenters, features, cmd, settings.IsWriteGroups, True, False, New ObjectModel.ObservableCollection(Of Common.PCDWrapper.ClsCommandWrapper), e)

        ' Each feature is written, and its characteristics as dimension axes of that feature: the nominal is the
        ' feature's, the tolerances the plan's.
        Dim h1 = cmds.Item("H1")
        Assert.Equal(OBTYPE.AUTO_CIRCLE, h1.Type)
        Dim x, y, z As Double
        ' The nominal XYZ of H1 is the plan's hole position, so the write kept the coordinates
        ' unchanged.
        h1.FeatureCommand.GetPoint(FPOINT_TYPES.POINT_XYZ, FDATA_DATASET.VP_NOMINAL, x, y, z)
        Assert.Equal({250.5, -40.125, 12.75}, {x, y, z})
        Assert.Equal(OBTYPE.AUTO_CIRCLE, cmds.Item("H2").Type)
        Assert.Equal(OBTYPE.AUTOSURFCMD, cmds.Item("SP1").Type)
        Assert.Equal(OBTYPE.AUTOSURFCMD, cmds.Item("SP2").Type)
        Dim axes As New List(Of (String, Integer, Double, Double, Double))
        Dim feat1 As String = ""
        ' Each BEGINDIMENSION sets feat1, and every axis command after it (dimension types above
        ' 1001) is recorded with that feature, its nominal and both tolerances; an axis before any
        ' BEGINDIMENSION would carry "".
        For Each c As Command In cmds
            If c.Type = OBTYPE.BEGINDIMENSION Then feat1 = c.DimensionCommand.Feat1
            If c.IsDimension AndAlso CInt(c.Type) > 1001 Then axes.Add((feat1, CInt(c.Type), c.DimensionCommand.NOMINAL, c.DimensionCommand.Plus, c.DimensionCommand.Minus))
        Next
        ' H1 gets two axes and SP1 one, in program order; H2 and SP2 get none. H1's 1002 axis has
        ' nominal 250.5, the X checked above, with the plan's 0.5 tolerances.
        Assert.Equal({("H1", 1005, 12.0, 0.2, 0.1), ("H1", 1002, 250.5, 0.5, 0.5), ("SP1", 1004, -5.125, 0.3, 0.3)}, axes)
    End Sub
End Class
