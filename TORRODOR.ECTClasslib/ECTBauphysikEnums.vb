' Enumerations for the building-physics data model: air gaps, construction and input types,
' geometry units, materials, windows and doors, and similar choices. Each member serializes to XML
' under its own name unless an XmlEnum attribute gives another, so renaming a member changes the
' serialized XML.
Imports System.Xml.Serialization

Public Enum ENUMAirgapType
    noAirGap
    Level0
    Level1
    Level2
End Enum

Public Enum ENUMCalcThermicType
    FLEX_CHECKBOX_STATE_CHECKED
    FLEX_CHECKBOX_STATE_CHECKED_GRAYED
    FLEX_CHECKBOX_STATE_UNCHECKED
    FLEX_CHECKBOX_STATE_UNCHECKED_GRAYED
End Enum

Public Enum ENUMConstructionInputType
    NOT_DEFINED
    SCHICHTAUFBAU
    UWERT
    RCWERT
End Enum

Public Enum ENUMConstructionType
    EXTERNAL_WALL
    EXTERNAL_WALL_TO_EARTH
    INTERNAL_WALL
    ROOF
    GROUND_FLOOR
    INTERMEDIATE_FLOOR_NO_HEATFLOW
    INTERMEDIATE_FLOOR_HEATFLOW_UPWARDS
    INTERMEDIATE_FLOOR_HEATFLOW_DOWNWARDS
    SLAB_OVER_THOROUGHFARE
    EXTERNAL_WALL_REAR_VENTILATED
    ROOF_REAR_VENTILATED
End Enum

Public Enum ENUMCutToFallAreaType
    undefinied
    A
    B
    C
End Enum

Public Enum ENUMECTGeometryShapeType
    Direkt
End Enum

Public Enum ENUMECTGeometryUnitType
    Exterior
    ''' <summary>
    ''' The XmlEnum names contain "1.5m", and an identifier cannot hold a dot. XML is written and
    ''' read with the attribute text, not the member name.
    ''' </summary>
    <XmlEnum("Earth_more_than_1.5m_below")>
    Earth_more_than_15m_below
    <XmlEnum("Earth_less_than_1.5m_below")>
    Earth_less_than_15m_below
    Interior
    Cellar
    Stairway
    Garage
    Wintergarden
    Attic
    Neighbour
End Enum

Public Enum ENUMECTGeometryVolumeType
    Direkt
End Enum

Public Enum ENUMEntryType
    Absolute
    Percentual
End Enum

Public Enum ENUMEpsilonType
    Normal_high_emissivity
    Low_emissivity
    Specified_emissivity
End Enum

Public Enum ENUMInputType
    Direkt
    Detailed
    Reference
End Enum

Public Enum ENUMLayerType
    homogeneous
    inhomogeneous
End Enum

Public Enum ENUMMaterialBaseUnit
    PIECE
    L
    M3
    M2
    KG
    M
End Enum

Public Enum ENUMMaterialMeasurePossibilitiesType
    UNDEF
    VALUES
    MIN_MAX
End Enum

Public Enum ENUMMeanTemperatureType
    M10
    P0
    P10
    P20
    P30
End Enum

Public Enum ENUMOrientation
    horizontal
    vertical
End Enum

Public Enum ENUMSchemaVersion
    SchemaVersion_12
End Enum

Public Enum ENUMWindowDoorType
    EXTERNALWINDOW
    EXTERNALDOOR
    INTERNALWINDOW
    INTERNALDOOR
End Enum

Public Enum ENUMdeltaTType
    ''' <summary>
    ''' Brackets escape the Default keyword, so the member is named default in code and in XML.
    ''' </summary>
    [default]
    userdefined
End Enum
