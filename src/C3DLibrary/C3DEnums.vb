''' <summary>
''' Valnebex event types: context index (Left 0, Right 1, General 2) times 3, plus 0 for contact,
''' 1 for off and 2 for general (see C3DEvent.Type). The second set of names is the one of the
''' 3-D workspace for the same nine values.
''' </summary>
Public Enum EC3DValnebexEventTypes
    NONE = -1
    LeftFootContact = 0
    LeftFootOff = 1
    LeftGeneral = 2
    RightFootContact = 3
    RightFootOff = 4
    RightGeneral = 5
    GeneralFootContact = 6
    GeneralFootOff = 7
    GeneralGeneral = 8
    ForeContactLeft = LeftFootContact
    ForeOffLeft = LeftFootOff
    GeneralLeft = LeftGeneral
    ForeContactRight = RightFootContact
    ForeOffRight = RightFootOff
    GeneralRight = RightGeneral
    ForeContactLower = GeneralFootContact
    ForeOffLower = GeneralFootOff
    GeneralLower = GeneralGeneral
    Custom = 9
End Enum

''' <summary>
''' Processor type of a C3D file (byte 4 of the parameter section: 84, 85, 86).
''' </summary>
Public Enum EC3DDataFormats
    PC
    DEC
    MIPS
End Enum

''' <summary>
''' Whether analog samples are stored signed or unsigned (ANALOG:FORMAT).
''' </summary>
Public Enum EC3DAnalogFormats
    EC3D_SignedAnalog
    EC3D_UnsignedAnalog
End Enum

''' <summary>
''' R, X, Y and Z index the residual and coordinate rows of a trajectory; XYZ gives the point and
''' TIME_RELATIVE the time of the frame from the first frame.
''' </summary>
Public Enum EC3DTrajectoryComponent
    R = 0
    X = 1
    Y = 2
    Z = 3
    XYZ = 4
    TIME_RELATIVE = 5
End Enum
