/*
 * Reads comprobante records for one RFCEmisor, one timbrado date range and one Origen, optionally
 * narrowed to one RFCReceptor, from SQL Server, and turns them into CLS_gComprobantes_Info
 * objects. The query overload gets a table name through CLS_MAESTRA and escapes the text filters.
 * It formats them into a filter fragment and wraps that fragment in a batch built from
 * CLS_Constantes templates. It then runs the batch through SqlHelper and hands the resulting
 * DataTable to the mapping overload. ConnectionString is the only shared state and must be set
 * before a query, since both the table lookup and the batch use it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using apiTaldedorCore.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using apiTaldedorCore.Utils;

namespace apiTaldedorCore.DataLayer
{
    public class CLS_gComprobantesDAL
    {
        /// <summary>
        /// Backing store for ConnectionString; it stays null until a caller assigns it, and each
        /// query reads it again rather than keeping its own copy.
        /// </summary>
        private string connectionString;

        #region Public Properties
        public string ConnectionString
        {
            get
            {
                return connectionString;
            }
            set
            {
                connectionString = value;
            }
        }

        #endregion

        #region MétodosPúblicos
        /// <summary>
        /// Builds and runs one SQL batch, then maps its rows. An empty RFCReceptor (the default)
        /// picks the template without a receptor filter; any other value, including null, picks the
        /// template that filters by receptor.
        /// </summary>
        public List<CLS_gComprobantes_Info> Comprobantes(string RFCEmisor, DateTime FECHATimbradoInicio, DateTime FECHATimbradoFin, string Origen, string RFCReceptor = "")
        {
            StringBuilder sb;
            StringBuilder sbQuery;

            DataTable dtResult;

            // The table name is looked up anew on each call with this instance's ConnectionString,
            // and outside the try, so a failure here reaches the caller as thrown rather than
            // being replaced by the catch below.
            string TableName = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(CLS_Constantes.GCOMPROBANTES_TABLENAME);

            string db = TableName;
            try
            {
                sb = new StringBuilder();
                sbQuery = new StringBuilder();

                // The comparison is against the empty string only, so null does not match: a null
                // RFCReceptor goes to the else branch, EscapeSqlLiteral returns null, and
                // string.Format writes it as empty text into the receptor placeholder.
                if (RFCReceptor == string.Empty)
                {
                    // Placeholder order in this template is emisor, start date, end date, origen.
                    // Each date is written as eight digits (year, month, day) with no time part,
                    // so any time of day on either DateTime is dropped before the query sees it.
                    sbQuery.AppendLine(string.Format(CLS_Constantes.SQL_QUERY_SELECT_COMPROBANTE, EscapeSqlLiteral(RFCEmisor), FECHATimbradoInicio.ToString("yyyyMMdd"), FECHATimbradoFin.ToString("yyyyMMdd"), EscapeSqlLiteral(Origen)));
                }

                else
                {
                    // Same fragment with the receptor inserted as the second placeholder, which
                    // moves the dates to third and fourth and Origen to fifth; the argument order
                    // here must follow the template's placeholders.
                    sbQuery.AppendLine(string.Format(CLS_Constantes.SQL_QUERY_SELECT_COMPROBANTE_BYRFCRECEPTOR, EscapeSqlLiteral(RFCEmisor), EscapeSqlLiteral(RFCReceptor), FECHATimbradoInicio.ToString("yyyyMMdd"), FECHATimbradoFin.ToString("yyyyMMdd"), EscapeSqlLiteral(Origen)));
                }

                // The batch text is these four fixed CLS_Constantes pieces in this order, followed
                // by the formatted select, each on its own line through AppendLine; the whole text
                // is sent as one batch, so this order is the order in which the statements appear.
                sb.AppendLine(CLS_Constantes.SQL_Query_CountRows);
                sb.AppendLine(CLS_Constantes.SQL_DECLARE_TABLE_VARIABLE_COMPROBANTE);
                sb.AppendLine(CLS_Constantes.SQL_INSERT_INTO_TABLE_VARIABLE_COMPROBANTE);
                sb.AppendLine(CLS_Constantes.SQL_FROM_SELECT_COMPROBANTE);

                //Query 
                sb.AppendLine(string.Format(CLS_Constantes.SQL_SELECT_COMPROBANTE, db, sbQuery));

                // The final select received the table name as its first placeholder and the filter
                // fragment as its second, with sbQuery rendered through its ToString including the
                // trailing line break. The single DataTable that comes back is mapped by the
                // overload below.
                dtResult = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);

                return Comprobantes(dtResult);
            }
            catch (Exception ex)
            {
                // Any exception inside the try, including SQL errors and mapping failures, reaches
                // callers as a new plain Exception whose message is
                // CLS_Constantes.LOG_SQL_IDENTIFY_ERROR, with no inner exception set.
                throw new Exception(CLS_Constantes.LOG_SQL_IDENTIFY_ERROR);
            }
        }

        /// <summary>
        /// Maps each DataRow to one CLS_gComprobantes_Info in row order; an empty table gives an
        /// empty list. Every listed column must exist in the table, since indexing by a missing
        /// column name throws. A DBNull column is skipped, leaving the property at its default:
        /// null for strings, DateTime.MinValue for dates, 0 for doubles.
        /// </summary>
        public List<CLS_gComprobantes_Info> Comprobantes(DataTable dtResult)
        {
            try
            {
                List<CLS_gComprobantes_Info> ldocs = new List<CLS_gComprobantes_Info>();
                foreach (DataRow dr in dtResult.Rows)
                {
                    CLS_gComprobantes_Info doc = new CLS_gComprobantes_Info();
                    // Each column is read twice, once for the DBNull test and once for the value.
                    // Text properties go through ToString, so a numeric or uniqueidentifier column
                    // still lands as its text form.
                    if (dr[CLS_gComprobantes_Info.FieldNames.OrigenSAT] != DBNull.Value)
                        doc.OrigenSAT = dr[CLS_gComprobantes_Info.FieldNames.OrigenSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.TipoComprobanteSAT] != DBNull.Value)
                        doc.TipoComprobanteSAT = dr[CLS_gComprobantes_Info.FieldNames.TipoComprobanteSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.SerieSAT] != DBNull.Value)
                        doc.SerieSAT = dr[CLS_gComprobantes_Info.FieldNames.SerieSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.FolioSAT] != DBNull.Value)
                        doc.FolioSAT = dr[CLS_gComprobantes_Info.FieldNames.FolioSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.UUIDSAT] != DBNull.Value)
                        doc.UUIDSAT = dr[CLS_gComprobantes_Info.FieldNames.UUIDSAT].ToString();

                    // Convert.ToDateTime returns a DateTime value unchanged but parses a string
                    // value with the current culture, so a text column here would depend on the
                    // process culture.
                    if (dr[CLS_gComprobantes_Info.FieldNames.FechaPagoSAT] != DBNull.Value)
                        doc.FechaPagoSAT = Convert.ToDateTime(dr[CLS_gComprobantes_Info.FieldNames.FechaPagoSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.FechaFacturacionSAT] != DBNull.Value)
                        doc.FechaFacturacionSAT = Convert.ToDateTime(dr[CLS_gComprobantes_Info.FieldNames.FechaFacturacionSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.FechaTimbradoSAT] != DBNull.Value)
                        doc.FechaTimbradoSAT = Convert.ToDateTime(dr[CLS_gComprobantes_Info.FieldNames.FechaTimbradoSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.DescuentoSAT] != DBNull.Value)
                        doc.DescuentoSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.DescuentoSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.IvaSAT] != DBNull.Value)
                        doc.IvaSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.IvaSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.SubtotalSAT] != DBNull.Value)
                        doc.SubtotalSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.SubtotalSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.TotalSAT] != DBNull.Value)
                        doc.TotalSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.TotalSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.ISHImporteSAT] != DBNull.Value)
                        doc.ISHImporteSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.ISHImporteSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.ISHPorcentajeSAT] != DBNull.Value)
                        doc.ISHPorcentajeSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.ISHPorcentajeSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.MontoPagoSAT] != DBNull.Value)
                        doc.MontoPagoSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.MontoPagoSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.MonedaSAT] != DBNull.Value)
                        doc.MonedaSAT = dr[CLS_gComprobantes_Info.FieldNames.MonedaSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.TipoCambioSAT] != DBNull.Value)
                        doc.TipoCambioSAT = Convert.ToDouble(dr[CLS_gComprobantes_Info.FieldNames.TipoCambioSAT]);

                    if (dr[CLS_gComprobantes_Info.FieldNames.RFCEmisorSAT] != DBNull.Value)
                        doc.RFCEmisorSAT = dr[CLS_gComprobantes_Info.FieldNames.RFCEmisorSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.RazonSocialEmisorSAT] != DBNull.Value)
                        doc.RazonSocialEmisorSAT = dr[CLS_gComprobantes_Info.FieldNames.RazonSocialEmisorSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.RFCReceptorSAT] != DBNull.Value)
                        doc.RFCReceptorSAT = dr[CLS_gComprobantes_Info.FieldNames.RFCReceptorSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.RazonSocialReceptorSAT] != DBNull.Value)
                        doc.RazonSocialReceptorSAT = dr[CLS_gComprobantes_Info.FieldNames.RazonSocialReceptorSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.VersionSAT] != DBNull.Value)
                        doc.VersionSAT = dr[CLS_gComprobantes_Info.FieldNames.VersionSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.MetodoDePagoSAT] != DBNull.Value)
                        doc.MetodoDePagoSAT = dr[CLS_gComprobantes_Info.FieldNames.MetodoDePagoSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.CondicionesDePagoSAT] != DBNull.Value)
                        doc.CondicionesDePagoSAT = dr[CLS_gComprobantes_Info.FieldNames.CondicionesDePagoSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.FormaDePagoSAT] != DBNull.Value)
                        doc.FormaDePagoSAT = dr[CLS_gComprobantes_Info.FieldNames.FormaDePagoSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.CfdiRelacionadoUUIDSAT] != DBNull.Value)
                        doc.CfdiRelacionadoUUIDSAT = dr[CLS_gComprobantes_Info.FieldNames.CfdiRelacionadoUUIDSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.TipoRelacionSAT] != DBNull.Value)
                        doc.TipoRelacionSAT = dr[CLS_gComprobantes_Info.FieldNames.TipoRelacionSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.ReceptorResidenciafiscalSAT] != DBNull.Value)
                        doc.ReceptorResidenciafiscalSAT = dr[CLS_gComprobantes_Info.FieldNames.ReceptorResidenciafiscalSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.ReceptorNumRegIdTribSAT] != DBNull.Value)
                        doc.ReceptorNumRegIdTribSAT = dr[CLS_gComprobantes_Info.FieldNames.ReceptorNumRegIdTribSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.ReceptorUsoCFDISAT] != DBNull.Value)
                        doc.ReceptorUsoCFDISAT = dr[CLS_gComprobantes_Info.FieldNames.ReceptorUsoCFDISAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.InformacionSAT] != DBNull.Value)
                        doc.InformacionSAT = dr[CLS_gComprobantes_Info.FieldNames.InformacionSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.PeriodicidadPagoSAT] != DBNull.Value)
                        doc.PeriodicidadPagoSAT = dr[CLS_gComprobantes_Info.FieldNames.PeriodicidadPagoSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.AcuseCanceladoSAT] != DBNull.Value)
                        doc.AcuseCanceladoSAT = dr[CLS_gComprobantes_Info.FieldNames.AcuseCanceladoSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.EmisorPaisSAT] != DBNull.Value)
                        doc.EmisorPaisSAT = dr[CLS_gComprobantes_Info.FieldNames.EmisorPaisSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.SATNoCertificadoSAT] != DBNull.Value)
                        doc.SATNoCertificadoSAT = dr[CLS_gComprobantes_Info.FieldNames.SATNoCertificadoSAT].ToString();

                    if (dr[CLS_gComprobantes_Info.FieldNames.EstatusSAT] != DBNull.Value)
                        doc.EstatusSAT = dr[CLS_gComprobantes_Info.FieldNames.EstatusSAT].ToString();



                    ldocs.Add(doc);
                }

                return ldocs;
            }
            catch (Exception ex)
            {
                // Rethrows a new Exception carrying only the original message, without its type or
                // stack trace. When called from the query overload, that outer catch then replaces
                // even this message with its constant.
                throw new Exception(ex.Message);
            }
        }

        public int GetPages(string RFCEmisor, string RFCReceptor, DateTime FECHATimbradoInicio, DateTime FECHATimbradoFin,  string Origen)
        {

            return (1);
        }
        #endregion

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted SQL string literal; for
        /// example a'b becomes a''b. Null passes through as null, and no other character is
        /// changed.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

    }


}
