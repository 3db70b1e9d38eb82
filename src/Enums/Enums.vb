Imports DevExpress.XtraPivotGrid
Namespace Enums
''' <summary>
''' Explicit values let callers store and compare these as integers.
''' </summary>
Public Enum SourceTypeData
    Data = 0
    PivotGrid = 1
    All = 2
    Custom = 3
End Enum

Public Enum MessageType
    Information = 0
    Question = 1
End Enum
End Namespace
