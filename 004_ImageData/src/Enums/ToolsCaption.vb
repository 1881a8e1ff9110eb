Namespace Enums
    ''' <summary>
    ''' Наименование инструмента
    ''' </summary>
    Public Enum ToolsCaption
        ''' <summary>
        ''' undo and redo have no case in the Tool constructor, so creating a Tool with them throws.
        ''' </summary>
        undo
        redo
        crop
        rotate
    End Enum
End Namespace
