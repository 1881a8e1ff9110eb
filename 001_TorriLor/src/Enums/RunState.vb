Namespace Enums
    ''' <summary>
    ''' Состояние выполнения отчета
    ''' </summary>
    Public Enum RunState
        ''' <summary>
        ''' Нет выполнения
        ''' </summary>
        none
        ''' <summary>
        ''' Выполнение завершилось ошибкой, текст в GetErrorMessage
        ''' </summary>
        [error]
    End Enum
End Namespace
