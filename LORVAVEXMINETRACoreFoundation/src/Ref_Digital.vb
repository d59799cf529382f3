Partial Module Ref_Digital

End Module
