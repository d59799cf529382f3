Partial Public Module Formatos

End Module
