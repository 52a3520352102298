' Stand-in for the maker's engine library (SoftexEngine): the databases the code names in place
' of the engine's key when it asks SoftexSQLDB.ExposeDbCnString for a connection string.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

        ''' <summary>MC_Live: the live MC database the program works on (the one SoftexSQLDB holds).</summary>
        Public Enum EnumHardCoded_Databases
            MC_Live
        End Enum

    End Module

End Namespace
