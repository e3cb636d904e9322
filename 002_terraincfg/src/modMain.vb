''' <summary>
''' Holds the single shared clsFacade instance that frmMain uses for the terrain.cfg path, silent
''' mode, and layer loading and saving.
''' </summary>
Module modMain

    Public Facade As New clsFacade

End Module
