' Stand-in for the host's surface kinds (Autodesk.Civil): the type of a surface, named after its
' class (Tin for TinSurface, GridVolume for GridVolumeSurface).
Namespace Autodesk.Civil
    Public Enum SurfaceType
        Tin = 0
        Grid = 1
        GridVolume = 2
        TinVolume = 3
    End Enum
End Namespace
