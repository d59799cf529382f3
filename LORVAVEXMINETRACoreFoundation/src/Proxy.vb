Partial Public Module Proxy

End Module
