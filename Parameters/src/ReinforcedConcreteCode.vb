''' <summary>
''' Selectable design code identifiers, with None first so it is the enum's default value.
''' </summary>
<Serializable>
Public Enum ReinforcedConcreteCode
    None
    AASHTO_LRFD_2017
    UBC97
    AS_3600_18
    IS_456_2000
    ACI_318_19
    BS_8110_97
    CSA_A233_19
    EUROCODE_2_2004
    NZS_3101_2006
    CP_65_1999
End Enum
