Imports IppDMSServiceLibraryNS.IppDmsNS

Namespace Global.IppDMSServiceLibraryNS.IppDMSwh

    ''' <summary>
    ''' A loaded inspection plan with its lookups by SystemID.uuid. The dictionaries start empty:
    ''' the reader of the plan (ClsEinlesenIppDMS.Einlesen) adds every tolerance, QC and element
    ''' to them, and QCSingle looks its tolerance up in ToleranceDict.
    ''' </summary>
    Public Class IPlan

        Public Property InspectionPlan As InspectionPlan
        Public Property ToleranceDict As New Dictionary(Of String, Tolerance)
        Public Property QCDict As New Dictionary(Of String, QC)
        Public Property QCSingleDict As New Dictionary(Of String, QC_Single)
        Public Property QCGroupDict As New Dictionary(Of String, QC_Group)
        Public Property IPEGeometricDict As New Dictionary(Of String, IPE_Geometric)
        Public Property IPEGroupDict As New Dictionary(Of String, IPEGroup)

        Public Sub New(_InspectionPlan As InspectionPlan)
            InspectionPlan = _InspectionPlan
        End Sub

        ''' <summary>
        ''' Reads an InspectionPlan document (root element InspectionPlan). Throws when the file is
        ''' missing or is no inspection plan.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As IPlan
            Return New IPlan(InspectionPlan.LoadFromFile(fileName))
        End Function

    End Class
End Namespace
