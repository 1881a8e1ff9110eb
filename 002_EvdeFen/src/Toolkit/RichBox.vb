Namespace Toolkit
    ''' <summary>
    ''' Перечисления редактора RgRichTextBox и его панели RgRichToolStrip
    ''' </summary>
    Public Class RichBox
        ''' <summary>
        ''' Действие кнопки панели форматирования
        ''' </summary>
        Public Enum ButtonType
            None
            Bold
            Italic
            Underline
            Strikeout
            HAlignmentLeft
            HAlignmentCentr
            HAlignmentRirht
            IndentLeft
            IndentRight
            Bullet
        End Enum

        ''' <summary>
        ''' Чем преобразуется HTML из буфера обмена при вставке
        ''' </summary>
        Public Enum ClipboardHtmlType
            none
            MarkupConverter
            TalleDor
        End Enum
    End Class

    ''' <summary>
    ''' Кнопка панели форматирования, которую RgRichToolStrip находит среди своих элементов
    ''' </summary>
    Public Interface IRichToolButton
        Event ButtonClick As EventHandler
        Property ButtonType As RichBox.ButtonType
        Property ButtonEnable As Boolean
    End Interface
End Namespace
