''' <summary>
''' Holds one default instance each of GUIGlobal, GBGlobal and GGPLApplication.
''' </summary>
Friend Module UpgradeSupport
    Friend GUIGlobal_definst As New GUIGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication
End Module
