Partial Public Module Urls

End Module
