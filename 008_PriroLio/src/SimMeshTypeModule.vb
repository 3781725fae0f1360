''' <summary>
''' Shares one Integer setting project-wide; it reads 0 until some code assigns it.
''' </summary>
Module SimMeshTypeModule
    Public sim_mesh_type As Integer
End Module
