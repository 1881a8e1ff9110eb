''' <summary>
''' Перечисления набора элементов: доступны как EvdeFen.Enums.X, Enums.X и просто X.
''' </summary>
Public Module Enums
    ''' <summary>
    ''' Состояние элемента, флаги складываются (Normal Or Hover Or Focus)
    ''' </summary>
    <Flags>
    Public Enum State
        Normal = 1
        Hover = 2
        Pressed = 4
        Focus = 8
        Disabled = 16
        Active = 32
    End Enum

    ''' <summary>
    ''' Стиль элемента; 0 означает, что стиль не задан
    ''' </summary>
    Public Enum Style
        Base = 1
        Alternative
        Dark
        ''' <summary>
        ''' Тёмный стиль в палитрах тот же, что Dark
        ''' </summary>
        Win10_Dark = Dark
        CardSeparator
        AliceBlue
    End Enum

    Public Enum Position
        None
        Left
        Right
        Top
        Bottom
        Down
    End Enum

    Public Enum PaleteType
        TalleDor
        Dark
        Windows
        Custom
        Nicky
        Base
        FormColor
        StandartColor
        [System]
        other
    End Enum

    Public Enum Location
        Left
        Right
    End Enum

    <Flags>
    Public Enum TabSpecButton
        None = 0
        Closed = 1
        Edited = 2
        Deleted = 4
    End Enum

    Public Enum MoveDirect
        up
        down
    End Enum
End Module
