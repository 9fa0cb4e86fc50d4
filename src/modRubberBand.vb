' Holds one module-wide rubber-band record (start, end, position, size, dragging flag) and a
' matching Rectangle, both public fields open to any code.
Option Strict Off
Option Explicit On
Module modRubberBand
    Structure RubberBand_Struct
        Dim X_start As Integer
        Dim Y_start As Integer
        Dim X_end As Integer
        Dim Y_end As Integer
        Dim x As Integer
        Dim y As Integer
        Dim width As Integer
        Dim height As Integer
        Dim blnDragging As Boolean
    End Structure
    Public RubberBand As RubberBand_Struct
    Public RubberBandRectangle As Rectangle
End Module
