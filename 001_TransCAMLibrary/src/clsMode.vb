''' <summary>
''' Wraps the integer Mode enum; values 1 to 6 run in sequence while ListView is 128.
''' </summary>
Public Class clsMode

    Public Enum Mode As Integer
        RowPosition = 1
        RowInsertion = 2
        PropertyGrid = 3
        FieldFilter = 4
        WebBrowser = 5
        BoundCheckboxList = 6
        ListView = 128
    End Enum

End Class
