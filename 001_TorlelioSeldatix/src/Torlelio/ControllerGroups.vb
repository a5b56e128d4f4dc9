Namespace Global.Torlelio
''' <summary>
''' Controller families by their place in the Explorer's type list (M5, M10, AS, Flex, Aegis,
''' DCM, ProMix): DCM and the Modbus ProMix are logged on with the Admin password by default.
''' </summary>
Public Enum ControllerGroups
    DCM = 5
    MODBUS = 6
End Enum
End Namespace
