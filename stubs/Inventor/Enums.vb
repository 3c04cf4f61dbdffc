' Stand-in for the CAD host's API (namespace Inventor), for AssemblyTools only: not a CAD system.
' The enumerations that AssemblyTools names, with the values its code casts from.

Public Enum ObjectTypeEnum
    kPartDocumentObject
    kAssemblyDocumentObject
    kPartComponentDefinitionObject
    kAssemblyComponentDefinitionObject
    kComponentOccurrenceObject
    kComponentOccurrenceProxyObject
End Enum

Public Enum DocumentTypeEnum
    kPartDocumentObject
    kAssemblyDocumentObject
End Enum

Public Enum CommandTypesEnum
    kShapeEditCmdType
    kQueryOnlyCmdType
End Enum

Public Enum ButtonDisplayEnum
    kAlwaysDisplayText = 43011
End Enum

Public Enum SelectionFilterEnum
    kAssemblyOccurrenceFilter
End Enum

Public Enum SelectionDeviceEnum
    kGraphicsWindowSelection
End Enum

' The order is that of the templates that FileManager names.
Public Enum SystemOfMeasureEnum
    kDefaultSystemOfMeasure
    kEnglishSystemOfMeasure
    kMetricSystemOfMeasure
End Enum

' 11268 to 11271 are metric lengths, 11272 to 11275 and 11324 English ones, 11323 the default.
Public Enum UnitsTypeEnum
    kMillimeterLengthUnits = 11269
    kInchLengthUnits = 11272
    kDefaultDisplayLengthUnits = 11323
End Enum

Public Enum ViewOrientationTypeEnum
    kDefaultViewOrientation
    kIsoTopRightViewOrientation
End Enum
