Partial Public Module Colecciones

End Module
