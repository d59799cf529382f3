Partial Module MinetraModules

End Module
