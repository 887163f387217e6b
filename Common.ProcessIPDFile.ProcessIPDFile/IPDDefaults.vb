''' <summary>
''' The defaults of one IPD file: one defaults object per auto feature type, filled by
''' IPDFile.subImportTheIPDefaultsFile. The LASER_* sections of the file are not read, so the
''' DefLaser* objects keep no values and write none.
''' </summary>
Public Class IPDDefaults
    Public Property IPDFilename As String
    Public Property DefAutoLine As New PCDAutoLine
    Public Property DefAutoPlane As New PCDAutoPlane
    Public Property DefAutoCircle As New PCDAutoCircle
    Public Property DefAutoCylinder As New PCDAutoCylinder
    Public Property DefAutoRoundSlot As New PCDAutoRoundSlot
    Public Property DefAutoSphere As New PCDAutoSphere
    Public Property DefAutoSquareSlot As New PCDAutoSquareSlot
    Public Property DefAutoEdge As New PCDAutoEdge
    Public Property DefAutoSurfacePoint As New PCDAutoSurfacePoint
    Public Property DefAutoVectorPoint As New PCDAutoVectorPoint
    Public Property DefAutoPolygon As New PCDAutoPolygon
    Public Property DefLaserCircle As New PCDAutoCircle
    Public Property DefLaserCylinder As New PCDAutoCylinder
    Public Property DefLaserEdgePoint As New PCDAutoEdge
    Public Property DefLaserRoundSlot As New PCDAutoRoundSlot
    Public Property DefLaserSphere As New PCDAutoSphere
    Public Property DefLaserSquareSlot As New PCDAutoSquareSlot
    Public Property DefLaserSurfacePoint As New PCDAutoSurfacePoint
End Class
