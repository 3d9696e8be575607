' Stand-in for the outside library DevExpress (small pieces reached from the app and the other stand-ins):
' the error type of the validation errors, the filter condition of the lookup editors, and the spell checker resource.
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

Namespace DevExpress.Data.Filtering

    Public Enum FilterCondition
        Contains
        StartsWith
        [Like]
        [Default]
        Equals
    End Enum

End Namespace

Namespace DevExpress.Xpf.SpellChecker

    ''' <summary>The spell checker is a product of its own: the stand-in keeps its options and checks nothing.</summary>
    Partial Public Class DXSpellChecker
        Inherits DependencyObject
        Public Property CheckAsYouType As Boolean
    End Class

End Namespace
