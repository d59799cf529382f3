Partial Module ConfigWeb

End Module
