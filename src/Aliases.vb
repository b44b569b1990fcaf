''' <summary>
''' Named result codes and button combinations; members take zero-based values.
''' </summary>
Public Enum RMBReturnValue
    RMB_OK
    RMB_Cancel
    RMB_Yes
    RMB_No
End Enum

Public Enum RudeButton
    RB_OKCancel
    RB_YesNo
    RB_YesYes
End Enum
