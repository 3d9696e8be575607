' Stand-in for the outside library DevExpress (small pieces reached from the app and the other stand-ins):
' the error type of the validation errors, the spell checker resource and the grid's custom summary arguments.
Imports System.Windows

Namespace DevExpress.XtraEditors.DXErrorProvider

    Public Enum ErrorType
        None
        [Default]
        Information
        Warning
        Critical
    End Enum

End Namespace

Namespace DevExpress.Xpf.SpellChecker

    ''' <summary>The spell checker is a product of its own: the stand-in keeps its options and checks nothing.</summary>
    Partial Public Class DXSpellChecker
        Inherits DependencyObject
        Public Property CheckAsYouType As Boolean
    End Class

End Namespace

Namespace DevExpress.Data

    Partial Public Class CustomSummaryEventArgs
        Inherits EventArgs
        Public Property Row As Object
        Public Property FieldValue As Object
        Public Property TotalValue As Object
    End Class

    Public Delegate Sub CustomSummaryEventHandler(sender As Object, e As CustomSummaryEventArgs)

End Namespace
