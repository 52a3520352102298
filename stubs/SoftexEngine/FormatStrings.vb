' Stand-in for the maker's engine library (SoftexEngine): the kinds of display format a grid column takes.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

        ''' <summary>The display format of a column (FrmDynamicRadGrid.GetFormat turns each into a format string).</summary>
        Public Enum enumFormatStrings
            None = 0
            DecimalFormat = 1
            DateFormat = 2
            IntegerFormat = 3
            UserFormat = 4
        End Enum

    End Module

End Namespace
