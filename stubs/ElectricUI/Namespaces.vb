' Stand-in for the ElectricUI framework: namespaces the program only imports.
Namespace ElectricUI.CustomExtensions
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.Controls
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.ModUI
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.Page
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.Au.Media
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.Au.Logging
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.Au.DataAccess.sql.SQLite
    Friend Module Placeholder
    End Module
End Namespace
Namespace ElectricUI.Au.DataAccess.DB
    Friend Module Placeholder
    End Module
End Namespace
