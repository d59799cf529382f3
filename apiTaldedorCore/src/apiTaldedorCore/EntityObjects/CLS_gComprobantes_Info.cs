/*
 * Holds one comprobante record as read by the data layer, together with the column names it is
 * mapped from. The nested FieldNames constants are the keys that CLS_gComprobantesDAL uses to
 * index DataRow columns, and each property is a plain get/set over a private field with no checks.
 * Value-type properties (DateTime and double) cannot hold null, so a record read from a row with a
 * null column shows the type's default instead.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System;
using apiTaldedorCore.Utils;


namespace apiTaldedorCore.EntityObjects
{
    /// <summary>
    /// An instance is a plain mutable holder built with the implicit parameterless constructor and
    /// then filled property by property; there is no equality override, so two records with the
    /// same UUIDSAT are still different objects.
    /// </summary>
    public class CLS_gComprobantes_Info
    {
        #region FieldName
        /// <summary>
        /// Each constant's value equals its name and must equal a column name returned by the
        /// query, because the mapper indexes DataRow columns with these strings. Changing one
        /// renames the column the mapper looks for, and a missing column makes the whole mapping
        /// call fail. Being const, the values are compiled into callers, so another assembly that
        /// uses them keeps the old text until rebuilt.
        /// </summary>
        public class FieldNames
        {
            public const string TipoComprobanteSAT = "TipoComprobanteSAT";
            public const string FechaTimbradoSAT = "FechaTimbradoSAT";
            public const string FolioSAT = "FolioSAT";
            public const string IvaSAT = "IvaSAT";
            public const string OrigenSAT = "OrigenSAT";
            public const string RazonSocialEmisorSAT = "RazonSocialEmisorSAT";
            public const string RazonSocialReceptorSAT = "RazonSocialReceptorSAT";
            public const string RFCEmisorSAT = "RFCEmisorSAT";
            public const string RFCReceptorSAT = "RFCReceptorSAT";
            public const string SerieSAT = "SerieSAT";
            public const string VersionSAT = "VersionSAT";
            public const string SubtotalSAT = "SubtotalSAT";
            public const string TotalSAT = "TotalSAT";
            public const string UUIDSAT = "UUIDSAT";
            public const string MonedaSAT = "MonedaSAT";
            public const string InformacionSAT = "InformacionSAT";
            public const string TipoCambioSAT = "TipoCambioSAT";
            public const string PeriodicidadPagoSAT = "PeriodicidadPagoSAT";
            public const string FechaPagoSAT = "FechaPagoSAT";
            public const string FechaFacturacionSAT = "FechaFacturacionSAT";
            public const string FormaDePagoSAT = "FormaDePagoSAT";
            public const string AcuseCanceladoSAT = "AcuseCanceladoSAT";
            public const string MetodoDePagoSAT = "MetodoDePagoSAT";
            public const string DescuentoSAT = "DescuentoSAT";
            public const string ISHPorcentajeSAT = "ISHPorcentajeSAT";
            public const string ISHImporteSAT = "ISHImporteSAT";
            public const string EstatusSAT = "EstatusSAT";
            public const string MontoPagoSAT = "MontoPagoSAT";
            public const string CondicionesDePagoSAT = "CondicionesDePagoSAT";
            public const string CfdiRelacionadoUUIDSAT = "CfdiRelacionadoUUIDSAT";
            public const string TipoRelacionSAT = "TipoRelacionSAT";
            public const string ReceptorResidenciafiscalSAT = "ReceptorResidenciafiscalSAT";
            public const string ReceptorNumRegIdTribSAT = "ReceptorNumRegIdTribSAT";
            public const string ReceptorUsoCFDISAT = "ReceptorUsoCFDISAT";
            public const string EmisorPaisSAT = "EmisorPaisSAT";
            public const string SATNoCertificadoSAT = "SATNoCertificadoSAT";

        }
        #endregion
        /// <summary>
        /// Like every string property here, this stays null when its source column is DBNull or
        /// when the object was never filled, so null and empty text are distinct cases for callers.
        /// </summary>
        private string _TipoComprobanteSAT;
        public string TipoComprobanteSAT
        {
            get { return _TipoComprobanteSAT; }
            set { _TipoComprobanteSAT = value; }
        }

        /// <summary>
        /// Non-nullable, so a DBNull column leaves DateTime.MinValue here. That default is the only
        /// sign the date was missing, and a range check treats it as the earliest possible date.
        /// </summary>
        private DateTime _FechaTimbradoSAT;
        public DateTime FechaTimbradoSAT
        {
            get { return _FechaTimbradoSAT; }
            set { _FechaTimbradoSAT = value; }
        }

        private string _FolioSAT;

        public string FolioSAT
        {
            get { return _FolioSAT; }
            set { _FolioSAT = value; }
        }

        private double _IvaSAT;
        public double IvaSAT
        {
            get { return _IvaSAT; }
            set { _IvaSAT = value; }
        }

        private string _OrigenSAT;
        public string OrigenSAT
        {
            get { return _OrigenSAT; }
            set { _OrigenSAT = value; }
        }

        private string _RazonSocialEmisorSAT;
        public string RazonSocialEmisorSAT
        {
            get { return _RazonSocialEmisorSAT; }
            set { _RazonSocialEmisorSAT = value; }
        }

        private string _RazonSocialReceptorSAT;
        public string RazonSocialReceptorSAT
        {
            get { return _RazonSocialReceptorSAT; }
            set { _RazonSocialReceptorSAT = value; }
        }

        private string _RFCEmisorSAT;
        public string RFCEmisorSAT
        {
            get { return _RFCEmisorSAT; }
            set { _RFCEmisorSAT = value; }
        }

        private string _RFCReceptorSAT;
        public string RFCReceptorSAT
        {
            get { return _RFCReceptorSAT; }
            set { _RFCReceptorSAT = value; }
        }

        private string _SerieSAT;
        public string SerieSAT
        {
            get { return _SerieSAT; }
            set { _SerieSAT = value; }
        }

        private string _VersionSAT;
        public string VersionSAT
        {
            get { return _VersionSAT; }
            set { _VersionSAT = value; }
        }

        private double _SubtotalSAT;
        public double SubtotalSAT
        {
            get { return _SubtotalSAT; }
            set { _SubtotalSAT = value; }
        }

        private double _TotalSAT;
        public double TotalSAT
        {
            get { return _TotalSAT; }
            set { _TotalSAT = value; }
        }

        /// <summary>
        /// Kept as the column's ToString text rather than as a Guid, so its letter case and layout
        /// are whatever the database returns; comparisons must allow for that.
        /// </summary>
        private string _UUIDSAT;
        public string UUIDSAT
        {
            get { return _UUIDSAT; }
            set { _UUIDSAT = value; }
        }

        private string _MonedaSAT;
        public string MonedaSAT
        {
            get { return _MonedaSAT; }
            set { _MonedaSAT = value; }
        }

        private string _InformacionSAT;
        public string InformacionSAT
        {
            get { return _InformacionSAT; }
            set { _InformacionSAT = value; }
        }

        /// <summary>
        /// A DBNull column leaves 0 here, not 1, so multiplying an amount by this value gives zero
        /// in that case; for example a TotalSAT of 100 times 0 is 0.
        /// </summary>
        private double _TipoCambioSAT;
        public double TipoCambioSAT
        {
            get { return _TipoCambioSAT; }
            set { _TipoCambioSAT = value; }
        }

        private string _PeriodicidadPagoSAT;
        public string PeriodicidadPagoSAT
        {
            get { return _PeriodicidadPagoSAT; }
            set { _PeriodicidadPagoSAT = value; }
        }

        /// <summary>
        /// Defaults to DateTime.MinValue when the column is null, like FechaTimbradoSAT. The mapper
        /// reads FechaPagoSAT and FechaFacturacionSAT independently, so one can be set while the
        /// other stays at MinValue.
        /// </summary>
        private DateTime _FechaPagoSAT;
        public DateTime FechaPagoSAT
        {
            get { return _FechaPagoSAT; }
            set { _FechaPagoSAT = value; }
        }

        private DateTime _FechaFacturacionSAT;
        public DateTime FechaFacturacionSAT
        {
            get { return _FechaFacturacionSAT; }
            set { _FechaFacturacionSAT = value; }
        }

        private string _FormaDePagoSAT;
        public string FormaDePagoSAT
        {
            get { return _FormaDePagoSAT; }
            set { _FormaDePagoSAT = value; }
        }

        private string _AcuseCanceladoSAT;
        public string AcuseCanceladoSAT
        {
            get { return _AcuseCanceladoSAT; }
            set { _AcuseCanceladoSAT = value; }
        }

        private string _MetodoDePagoSAT;
        public string MetodoDePagoSAT
        {
            get { return _MetodoDePagoSAT; }
            set { _MetodoDePagoSAT = value; }
        }

        private double _DescuentoSAT;
        public double DescuentoSAT
        {
            get { return _DescuentoSAT; }
            set { _DescuentoSAT = value; }
        }

        /// <summary>
        /// The mapper copies ISHPorcentajeSAT and ISHImporteSAT separately, and nothing in this
        /// class derives one from the other or checks that they agree.
        /// </summary>
        private double _ISHPorcentajeSAT;
        public double ISHPorcentajeSAT
        {
            get { return _ISHPorcentajeSAT; }
            set { _ISHPorcentajeSAT = value; }
        }

        private double _ISHImporteSAT;
        public double ISHImporteSAT
        {
            get { return _ISHImporteSAT; }
            set { _ISHImporteSAT = value; }
        }

        /// <summary>
        /// Filled as text from the EstatusSAT column; this class does not restrict it to any set of
        /// values.
        /// </summary>
        private string _EstatusSAT;
        public string EstatusSAT
        {
            get { return _EstatusSAT; }
            set { _EstatusSAT = value; }
        }

        private double _MontoPagoSAT;
        public double MontoPagoSAT
        {
            get { return _MontoPagoSAT; }
            set { _MontoPagoSAT = value; }
        }

        private string _CondicionesDePagoSAT;
        public string CondicionesDePagoSAT
        {
            get { return _CondicionesDePagoSAT; }
            set { _CondicionesDePagoSAT = value; }
        }

        /// <summary>
        /// Held as one string from the CfdiRelacionadoUUIDSAT column, separately from UUIDSAT; the
        /// class does not link the two records.
        /// </summary>
        private string _CfdiRelacionadoUUIDSAT;
        public string CfdiRelacionadoUUIDSAT
        {
            get { return _CfdiRelacionadoUUIDSAT; }
            set { _CfdiRelacionadoUUIDSAT = value; }
        }

        private string _TipoRelacionSAT;
        public string TipoRelacionSAT
        {
            get { return _TipoRelacionSAT; }
            set { _TipoRelacionSAT = value; }
        }

        private string _ReceptorResidenciafiscalSAT;
        public string ReceptorResidenciafiscalSAT
        {
            get { return _ReceptorResidenciafiscalSAT; }
            set { _ReceptorResidenciafiscalSAT = value; }
        }

        private string _ReceptorNumRegIdTribSAT;
        public string ReceptorNumRegIdTribSAT
        {
            get { return _ReceptorNumRegIdTribSAT; }
            set { _ReceptorNumRegIdTribSAT = value; }
        }

        private string _ReceptorUsoCFDISAT;
        public string ReceptorUsoCFDISAT
        {
            get { return _ReceptorUsoCFDISAT; }
            set { _ReceptorUsoCFDISAT = value; }
        }

        private string _EmisorPaisSAT;
        public string EmisorPaisSAT
        {
            get { return _EmisorPaisSAT; }
            set { _EmisorPaisSAT = value; }
        }

        /// <summary>
        /// The last column the mapper reads. Adding a property means adding a FieldNames constant,
        /// a column in the query and a matching DBNull-checked read in CLS_gComprobantesDAL;
        /// otherwise the new property stays at its default.
        /// </summary>
        private string _SATNoCertificadoSAT;
        public string SATNoCertificadoSAT
        {
            get { return _SATNoCertificadoSAT; }
            set { _SATNoCertificadoSAT = value; }
        }
    }
}
