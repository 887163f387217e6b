Imports Common.ProcessINSFile.ProcessINSFile
Imports Xunit

' The VW ID patterns, through 006's IsHilfspunkt: a 14-character measuring point ID and "_nn".
Public Class RegexPatternTests

    <Fact>
    Public Sub AnAuxiliaryPointIsAFullVWIDWithItsNumber()
        ' The constructor reaches constructors whose bodies name WPF types; IsHilfspunkt reads only the ID.
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ClsCSVFeature)), ClsCSVFeature)
        f.ID = "MRREF1200_RVBA_01"
        Assert.True(f.IsHilfspunkt)
        f.ID = "MLABC0043_L_CA_02"
        Assert.True(f.IsHilfspunkt)
        f.ID = "MRREF1200_RVBA"
        Assert.False(f.IsHilfspunkt)
    End Sub
End Class
