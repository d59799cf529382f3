Partial Public Module Enumeradores

End Module
