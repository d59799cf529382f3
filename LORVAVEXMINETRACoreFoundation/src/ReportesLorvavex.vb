Partial Public Module ReportesLorvavex

End Module
