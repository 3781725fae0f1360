''' <summary>
''' Holds a registry subkey path and value name as shared constants; MustInherit prevents instances.
''' </summary>
Public MustInherit Class CoolSimConstants

#Region " Class Constants "

    Public Const strREGSUBKEY As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_LOCALMACHINE_LOCKDOWN"

    Public Const strREGVALUENAME As String = "iexplore.exe"

#End Region

End Class
