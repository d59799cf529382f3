namespace apiTaldedorCore.Utils
{
    /// <summary>
    /// Constantes de la consulta de comprobantes: la clave del libro, las partes del lote SQL que
    /// arma CLS_gComprobantesDAL y el texto de error.
    /// </summary>
    public static class CLS_Constantes
    {
        /// <summary>
        /// Clave del libro de comprobantes (nom_tabla en ebook_documentos_capturados_enc).
        /// </summary>
        public const string GCOMPROBANTES_TABLENAME = "gComprobantes";

        /// <summary>
        /// Condicion por emisor: {0} RFC emisor, {1} y {2} fechas yyyyMMdd (dias completos), {3} origen.
        /// </summary>
        public const string SQL_QUERY_SELECT_COMPROBANTE = "RFCEmisorSAT = '{0}' AND CONVERT(DATE, FechaTimbradoSAT) BETWEEN '{1}' AND '{2}' AND OrigenSAT = '{3}'";

        /// <summary>
        /// Condicion por emisor y receptor: {0} RFC emisor, {1} RFC receptor, {2} y {3} fechas yyyyMMdd, {4} origen.
        /// </summary>
        public const string SQL_QUERY_SELECT_COMPROBANTE_BYRFCRECEPTOR = "RFCEmisorSAT = '{0}' AND RFCReceptorSAT = '{1}' AND CONVERT(DATE, FechaTimbradoSAT) BETWEEN '{2}' AND '{3}' AND OrigenSAT = '{4}'";

        /// <summary>
        /// Sin conteo de filas: el lote devuelve solo el resultado final.
        /// </summary>
        public const string SQL_Query_CountRows = "SET NOCOUNT ON;";

        public const string SQL_DECLARE_TABLE_VARIABLE_COMPROBANTE = "DECLARE @Comprobantes TABLE (" +
            "OrigenSAT NVARCHAR(10), TipoComprobanteSAT NVARCHAR(10), SerieSAT NVARCHAR(25), FolioSAT NVARCHAR(40)," +
            "UUIDSAT NVARCHAR(36), FechaPagoSAT DATETIME, FechaFacturacionSAT DATETIME, FechaTimbradoSAT DATETIME," +
            "DescuentoSAT FLOAT, IvaSAT FLOAT, SubtotalSAT FLOAT, TotalSAT FLOAT," +
            "ISHImporteSAT FLOAT, ISHPorcentajeSAT FLOAT, MontoPagoSAT FLOAT, MonedaSAT NVARCHAR(10)," +
            "TipoCambioSAT FLOAT, RFCEmisorSAT NVARCHAR(13), RazonSocialEmisorSAT NVARCHAR(255), RFCReceptorSAT NVARCHAR(13)," +
            "RazonSocialReceptorSAT NVARCHAR(255), VersionSAT NVARCHAR(10), MetodoDePagoSAT NVARCHAR(10), CondicionesDePagoSAT NVARCHAR(255)," +
            "FormaDePagoSAT NVARCHAR(10), CfdiRelacionadoUUIDSAT NVARCHAR(36), TipoRelacionSAT NVARCHAR(10), ReceptorResidenciafiscalSAT NVARCHAR(10)," +
            "ReceptorNumRegIdTribSAT NVARCHAR(40), ReceptorUsoCFDISAT NVARCHAR(10), InformacionSAT NVARCHAR(MAX), PeriodicidadPagoSAT NVARCHAR(10)," +
            "AcuseCanceladoSAT NVARCHAR(MAX), EmisorPaisSAT NVARCHAR(10), SATNoCertificadoSAT NVARCHAR(20), EstatusSAT NVARCHAR(20));";

        public const string SQL_INSERT_INTO_TABLE_VARIABLE_COMPROBANTE = "INSERT INTO @Comprobantes (" +
            "OrigenSAT, TipoComprobanteSAT, SerieSAT, FolioSAT, UUIDSAT, FechaPagoSAT, " +
            "FechaFacturacionSAT, FechaTimbradoSAT, DescuentoSAT, IvaSAT, SubtotalSAT, TotalSAT, " +
            "ISHImporteSAT, ISHPorcentajeSAT, MontoPagoSAT, MonedaSAT, TipoCambioSAT, RFCEmisorSAT, " +
            "RazonSocialEmisorSAT, RFCReceptorSAT, RazonSocialReceptorSAT, VersionSAT, MetodoDePagoSAT, CondicionesDePagoSAT, " +
            "FormaDePagoSAT, CfdiRelacionadoUUIDSAT, TipoRelacionSAT, ReceptorResidenciafiscalSAT, ReceptorNumRegIdTribSAT, ReceptorUsoCFDISAT, " +
            "InformacionSAT, PeriodicidadPagoSAT, AcuseCanceladoSAT, EmisorPaisSAT, SATNoCertificadoSAT, EstatusSAT)";

        public const string SQL_FROM_SELECT_COMPROBANTE = "SELECT " +
            "OrigenSAT, TipoComprobanteSAT, SerieSAT, FolioSAT, UUIDSAT, FechaPagoSAT, " +
            "FechaFacturacionSAT, FechaTimbradoSAT, DescuentoSAT, IvaSAT, SubtotalSAT, TotalSAT, " +
            "ISHImporteSAT, ISHPorcentajeSAT, MontoPagoSAT, MonedaSAT, TipoCambioSAT, RFCEmisorSAT, " +
            "RazonSocialEmisorSAT, RFCReceptorSAT, RazonSocialReceptorSAT, VersionSAT, MetodoDePagoSAT, CondicionesDePagoSAT, " +
            "FormaDePagoSAT, CfdiRelacionadoUUIDSAT, TipoRelacionSAT, ReceptorResidenciafiscalSAT, ReceptorNumRegIdTribSAT, ReceptorUsoCFDISAT, " +
            "InformacionSAT, PeriodicidadPagoSAT, AcuseCanceladoSAT, EmisorPaisSAT, SATNoCertificadoSAT, EstatusSAT";

        /// <summary>
        /// {0} tabla de encabezados del libro, {1} condicion. Cierra el INSERT y devuelve la tabla
        /// como unico resultado.
        /// </summary>
        public const string SQL_SELECT_COMPROBANTE = "FROM {0} WHERE {1};\r\n" +
            "SELECT * FROM @Comprobantes ORDER BY FechaTimbradoSAT;";

        public const string LOG_SQL_IDENTIFY_ERROR = "Error al consultar los comprobantes en la base de datos.";
    }
}
