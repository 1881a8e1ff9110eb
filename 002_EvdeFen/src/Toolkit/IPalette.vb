' A palette maps a style and a state to one visual setting: back, border or content colour, border
' width and radius, or image position.
Imports System.Drawing

Namespace Toolkit
Public Interface IPalette
    Function GetBackColor(ByVal style As Enums.Style, ByVal state As Enums.State) As Color
    Function GetBorderColor(ByVal style As Enums.Style, ByVal state As Enums.State) As Color
    Function GetBorderWidth(ByVal style As Enums.Style, ByVal state As Enums.State) As Integer
    Function GetBorderRadius(ByVal style As Enums.Style, ByVal state As Enums.State) As Integer
    Function GetContentColor(ByVal style As Enums.Style, ByVal state As Enums.State) As Color
    Function GetContentImagePosition(ByVal style As Enums.Style, ByVal state As Enums.State) As Enums.Position
End Interface
End Namespace
