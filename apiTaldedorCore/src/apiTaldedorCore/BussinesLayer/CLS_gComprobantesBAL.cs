/*
 * Looks up CFDI comprobantes for a company RFC and returns them either as a JSON-like string or as
 * a page count. The query methods first match the RFC to a project id in LoProIDS.xml in the
 * application folder. setLoproConnection then switches ConnectionString to that project's
 * database, and getLoproKey saves a report through ReportPersister when none is found. After that
 * a stored procedure runs with the request parameters, and getResponseJSON serializes the
 * resulting table. The connection string lives in the DAL instance and each lookup overwrites it,
 * so the procedure call must follow getLoproKey on the same instance.
 */
namespace apiTaldedorCore.BussinesLayer
{
    using System;
    using System.IO;
    using System.Data;
    using System.Text;
    using System.Xml;
    using LORVAVEX.EVRERA.DataAccess;
    using System.Collections;
    using apiTaldedorCore.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

    /// <summary>
    /// Logica de consulta de comprobantes.
    /// </summary>
    public class CLS_gComprobantesBAL
    {
        #region Feilds

        /// <summary>
        /// Holds the RFC that Origen selects in consultaCfdisClientesProveedores. Each call clears
        /// it first, then passes it to both the key check and the id lookup.
        /// </summary>
        private string str_condicionRFC = string.Empty;

        /// <summary>
        /// Retry budget for setLoproConnection, decremented on each attempt. It is an instance
        /// field and is not reset per call, so the attempts are shared by every lookup made through
        /// the same instance.
        /// </summary>
        int getLoproDataConut = 3;

        /// <summary>
        /// Storage behind the ConnectionString property. setLoproConnection overwrites it with the
        /// project database, so later stored procedure calls go to that server.
        /// </summary>
        apiTaldedorCore.DataLayer.CLS_gComprobantesDAL DAL = new apiTaldedorCore.DataLayer.CLS_gComprobantesDAL();

        #endregion

        #region Ctor

        public CLS_gComprobantesBAL()
        { }
        #endregion

        #region Properties

        /// <summary>
        /// Reads and writes the connection string kept in DAL. Callers may set a starting value,
        /// but a successful lookup in setLoproConnection replaces it.
        /// </summary>
        public string ConnectionString
        {
            get { return DAL.ConnectionString; }
            set { DAL.ConnectionString = value; }
        }

        #endregion

        #region Metodos

        /// <summary>
        /// Metodo de prueba sin implementacion
        /// </summary>
        /// <param name="RFCEmisor">RFC Emisor</param>
        /// <param name="RFCReceptor">RFC Receptor</param>
        /// <param name="FECHATimbradoInicio">Fecha Inicio</param>
        /// <param name="FECHATimbradoFin">Fech Fin</param>
        /// <param name="Origen">Origen</param>
        /// <param name="pages">Pages</param>
        public void ComprobantesTest(string RFCEmisor, string RFCReceptor,
            DateTime FECHATimbradoInicio, DateTime FECHATimbradoFin,
            string Origen, int pages)
        {

        }

        /// <summary>
        /// Metodo para consultar cfdis de nomina
        /// </summary>
        /// <param name="cancelada">Cancelada</param>
        /// <param name="RFCEmisor">RFC Emisor</param>
        /// <param name="serie">Serie</param>
        /// <param name="FECHAInicio">Fecha Inicio</param>
        /// <param name="FECHAFin">Fecha Fin</param>
        /// <param name="page">Pagina</param>
        /// <param name="getpages">Get paginas</param>
        /// <returns>Cadena con información JSON</returns>
        public string consultaCfdisNomina(
          bool cancelada,
          string RFCEmisor,
          string serie,
          DateTime FECHAInicio,
          DateTime FECHAFin,
          int page,
          int getpages)
        {
            try
            {
                DataTable dataTable = new DataTable();
                // getLoproKey switches the connection to the project database of RFCEmisor, so it
                // must come before the stored procedure call. It returns true or throws.
                if (getLoproKey(RFCEmisor, FECHAInicio, FECHAFin))
                {
                    // The folio id is read as text from the LoProID column of the XML row matched
                    // by RFC; if several rows match, the first is used.
                    string id = getLoproID(RFCEmisor);
                    Hashtable parameterTable = new Hashtable();
                    parameterTable.Add("@sd", FECHAInicio);
                    parameterTable.Add("@ed", FECHAFin);
                    parameterTable.Add("@folioID", id);
                    // The stored procedure takes the flag as an integer, so true maps to 1 and
                    // false to 0.
                    parameterTable.Add("@cancelada", cancelada ? 1 : 0);
                    parameterTable.Add("@serie", serie);
                    parameterTable.Add("@page", page);
                    parameterTable.Add("@getpages", getpages);
                    // Same procedure and parameters as GetPages_Nom. Here the whole table is
                    // serialized instead of a page count being read from it.
                    dataTable = SqlHelper.GetTableFromStoredProcedure("_api_getCfdisPaymentTest_2", parameterTable, ConnectionString, 900000);
                    return getResponseJSON(dataTable);
                }

                return null;
            }
            catch (Exception ex)
            {
                // Only the message is kept; the original exception type and stack trace are lost
                // to the caller.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Metodo para consultar cfdis de cliente proveedores
        /// </summary>
        /// <param name="cancelada">Cancelada</param>
        /// <param name="emisorRFC">RFC Emisor</param>
        /// <param name="receptorRFC">RFC Receptor</param>
        /// <param name="Origen">Origen</param>
        /// <param name="TipoDocumento">Tipo Documento</param>
        /// <param name="serie">Serie</param>
        /// <param name="fechaEmisionInicio">Fecha Emision Inicio</param>
        /// <param name="fechaEmisionFin">Fecha Emision Fin</param>
        /// <param name="page">Pagina</param>
        /// <returns>Cadena de JSON con la informacion</returns>
        public string consultaCfdisClientesProveedores(
          bool cancelada,
          string emisorRFC,
          string receptorRFC,
          string Origen,
          string TipoDocumento,
          string serie,
          DateTime fechaEmisionInicio,
          DateTime fechaEmisionFin,
          int page)
        {
            try
            {
                // Cleared first so that an RFC left from an earlier call on this instance is not
                // reused when Origen matches no case.
                str_condicionRFC = "";
                // Origen "0" and "2" pick the issuer RFC and "1" picks the receiver RFC. Any other
                // value leaves the RFC empty, and the lookup then throws "Consulte a su
                // administrador" unless the XML has a row with an empty CompanyRFC. A null Origen,
                // or a null RFC in the chosen case, throws before any lookup.
                switch (Origen.ToUpper())
                {

                    case "0":
                        str_condicionRFC = (emisorRFC.ToUpper());
                        break;
                    case "1":
                        str_condicionRFC = (receptorRFC.ToUpper());
                        break;
                    case "2":
                        str_condicionRFC = (emisorRFC.ToUpper());
                        break;
                }
                // Uses the single-argument overload, which requests a different report key and
                // saves with SaveReport rather than SaveReportTemplate.
                if (getLoproKey(str_condicionRFC))
                {
                    //Buscando el id de la base de datos
                    string foliID = getLoproID(str_condicionRFC);
                    Hashtable parameterTable;
                    parameterTable = new Hashtable();
                    parameterTable.Add("@emisor", emisorRFC);
                    parameterTable.Add("@receptor", receptorRFC);
                    // Origen is passed unchanged as the mode, so the procedure sees the same code
                    // that chose the RFC.
                    parameterTable.Add("@Mode", Origen);
                    parameterTable.Add("@DocType", TipoDocumento);
                    parameterTable.Add("@sd", fechaEmisionInicio);
                    parameterTable.Add("@ed", fechaEmisionFin);
                    parameterTable.Add("@folioID", foliID);
                    parameterTable.Add("@cancelada", (cancelada == true) ? 1 : 0);
                    parameterTable.Add("@serie", serie);
                    parameterTable.Add("@page", page);
                    DataTable dataTable = SqlHelper.GetTableFromStoredProcedure("_api_getCfdisGeneral", parameterTable, ConnectionString, 900000);
                    return getResponseJSON(dataTable);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Metodo para obtener paginas
        /// </summary>
        /// <param name="cancelada">Cancelada</param>
        /// <param name="RFCEmisor">RFC Emisor</param>
        /// <param name="serie">Serie</param>
        /// <param name="FECHAInicio">Fecha Inicio</param>
        /// <param name="FECHAFin">Fecha Fin</param>
        /// <param name="page">Pagina</param>
        /// <param name="getpages">Get pagina</param>
        /// <returns>Numero de paginas</returns>
        public int GetPages_Nom(
          bool cancelada,
          string RFCEmisor,
          string serie,
          DateTime FECHAInicio,
          DateTime FECHAFin,
          int page,
          int getpages)
        {
            // Stays 0 when the procedure returns no rows.
            int num = 0;
            try
            {
                if (getLoproKey(RFCEmisor, FECHAInicio, FECHAFin))
                {
                    string id = getLoproID(RFCEmisor);
                    Hashtable parameterTable = new Hashtable();
                    parameterTable.Add("@sd", FECHAInicio);
                    parameterTable.Add("@ed", FECHAFin);
                    parameterTable.Add("@folioID", id);
                    parameterTable.Add("@cancelada", cancelada ? 1 : 0);
                    parameterTable.Add("@serie", serie);
                    parameterTable.Add("@page", page);
                    parameterTable.Add("@getpages", getpages);
                    // Each row overwrites num, so with several rows the first column of the last
                    // row wins. The text is parsed as a double and rounded up: "2.3" gives 3 and
                    // "4" gives 4. A non-numeric value throws, and its message is rethrown.
                    foreach (DataRow row in SqlHelper.GetTableFromStoredProcedure("_api_getCfdisPaymentTest_2", parameterTable, ConnectionString, 900000).Rows)
                        num = Convert.ToInt32(Math.Ceiling(Convert.ToDouble(row.ItemArray[0].ToString())));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return num;
        }

        /// <summary>
        /// Resolves the project for emisor and points ConnectionString at its database. It then
        /// saves a report template when GetReport finds no usable report. It returns true whenever
        /// it does not throw.
        /// </summary>
        private bool getLoproKey(string emisor, DateTime fi, DateTime ff)
        {
            //*************************************************
            //Metodo para verificar banderas de key de seguridad
            //*************************************************
            ReportPersister reportPersister;
            try
            {
                //Metodo para obtener el id
                int num = getLoproDataRow(emisor);
                // Must run before the persister and GetReport receive ConnectionString, because
                // this call switches the string to the project database.
                setLoproConnection(num);
                //
                reportPersister = new ReportPersister();
                // The persister gets the switched string, so anything it saves goes to the project
                // database.
                reportPersister.SetConnectionString(ConnectionString);
                //
                CLS_ReportInfo reportInfo = new CLS_ReportBAL { ConnectionString = ConnectionString }.GetReport(StringTable.a(-1128270883));
                //Verificando si el reporte tiene activa key de seguridad o no
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    // Runs only when no report is returned or its Id is zero or negative.
                    reportPersister.SaveReportTemplate();
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Same steps as the three-argument overload, except that it requests another report key
        /// and saves with SaveReport.
        /// </summary>
        private bool getLoproKey(string emisor)
        {
            //*************************************************
            //Metodo para verificar banderas de key de seguridad
            //*************************************************
            ReportPersister reportPersister;
            try
            {
                //Metodo para obtener el id
                int num = getLoproDataRow(emisor);
                setLoproConnection(num);
                //
                reportPersister = new ReportPersister();
                reportPersister.SetConnectionString(ConnectionString);
                //
                CLS_ReportInfo reportInfo = new CLS_ReportBAL { ConnectionString = ConnectionString }.GetReport(StringTable.a(-1128271261));
                //Verificando si el reporte tiene activa key de seguridad o no
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    // Runs only when the report is missing or its Id is not positive.
                    reportPersister.SaveReport();
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Metodo para obtener el id del cliente
        /// </summary>
        /// <param name="emisor">Emisor</param>
        /// <returns>Id del cliente</returns>
        private int getLoproDataRow(string emisor)
        {
            //*******************************************
            //Metodo para obtener el id de las bases Loro
            //*******************************************
            try
            {
                // Starts empty, so a file with no tables or no ProjectInfo table ends in the
                // "Consulte a su administrador" error below rather than an index error.
                DataRow[] dataRowArray = new DataRow[0];
                // The XML is read from the application base directory on every call; nothing is
                // cached between calls.
                string filePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LoProIDS.xml");
                if (File.Exists(filePath))
                {
                    //Obtener datos del XML
                    DataSet dataSet = new DataSet();
                    // DTD processing is prohibited and no resolver is set, so the reader loads no
                    // external entities or documents while filling the DataSet.
                    using (XmlReader reader = XmlReader.Create(filePath, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
                        dataSet.ReadXml(reader);
                    //Verificar que exista informacion
                    if (dataSet != null && dataSet.Tables.Count > 0)
                    {
                        // Rows are matched by CompanyRFC through a DataTable.Select filter. Single
                        // quotes in the RFC are doubled so the value stays inside the filter's
                        // quoted literal, and a null emisor is matched as an empty string.
                        if (dataSet.Tables.Contains("ProjectInfo"))
                        {
                            //Confirmar que existe infomacion
                            DataTable dataTable = dataSet.Tables["ProjectInfo"];
                            // An existing but empty ProjectInfo table gives the same message as an
                            // RFC with no match.
                            if (dataTable.Rows.Count <= 0)
                                throw new Exception("Consulte a su administrador");
                            //Condicion del id base de datos con el rfc
                            dataRowArray = dataTable.Select(string.Format("CompanyRFC = '{0}'", (emisor ?? string.Empty).Replace("'", "''")));
                        }
                    }
                }
                else
                    throw new Exception("file not found " + filePath);
                // Reached both when no row matched and when the ProjectInfo table was absent.
                if (dataRowArray.Length == 0)
                    throw new Exception("Consulte a su administrador");
                // Only the first matching row is used. A LoProID that is not an integer throws a
                // FormatException, whose message is rethrown.
                return Convert.ToInt32(dataRowArray[0]["LoProID"].ToString());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Metodo para obtener el id de la key de seguridad de la base
        /// </summary>
        /// <param name="emisor">Emisior</param>
        /// <returns>Key id</returns>
        private string getLoproID(string emisor)
        {
            // Repeats the file read and filter of getLoproDataRow but returns LoProID as text with
            // no conversion, so a non-numeric value passes here.
            try
            {
                DataRow[] dataRowArray = new DataRow[0];
                string filePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LoProIDS.xml");
                if (File.Exists(filePath))
                {
                    DataSet dataSet = new DataSet();
                    using (XmlReader reader = XmlReader.Create(filePath, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
                        dataSet.ReadXml(reader);
                    if (dataSet != null && dataSet.Tables.Count > 0)
                    {
                        if (dataSet.Tables.Contains("ProjectInfo"))
                        {
                            DataTable dataTable = dataSet.Tables["ProjectInfo"];
                            if (dataTable.Rows.Count <= 0)
                                throw new Exception("Consulte a su administrador");
                            dataRowArray = dataTable.Select(string.Format("CompanyRFC = '{0}'", (emisor ?? string.Empty).Replace("'", "''")));
                        }
                    }
                }
                else
                    throw new Exception("file not found " + filePath);
                // Same failure cases as getLoproDataRow: a missing file, an empty table or no
                // matching RFC.
                if (dataRowArray.Length == 0)
                    throw new Exception("Consulte a su administrador");
                return dataRowArray[0]["LoProID"].ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Metodo para asignar la cadena de conexion del proyecto
        /// </summary>
        /// <param name="loproId">Id del proyecto</param>
        private void setLoproConnection(int loproId)
        {
            CLS_LicenseServiceProxy licenseProxy;
            try
            {
                // Decremented before any work, so each attempt, including a recursive retry,
                // spends one unit of the shared budget.
                getLoproDataConut = getLoproDataConut - 1;
                // A zero or negative id skips the lookup and leaves ConnectionString unchanged.
                if (loproId > 0)
                {
                    licenseProxy = new CLS_LicenseServiceProxy();
                    licenseProxy.LicenseServiceActive();
                    //Buscando el proyecto en el sistema y despues en el servicio de licencias
                    CLS_ProjectInfo projectInfo = new CLS_Project().GetProjectFromSys(loproId);
                    // Falls back to the license service only when the local system returns null.
                    if (projectInfo == null)
                        projectInfo = licenseProxy.GetProject(loproId);
                    // The connection string changes only for a project with a positive Id.
                    // Otherwise the previous string stays and no error is raised.
                    if (projectInfo != null && projectInfo.Id > 0)
                        ConnectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);
                }
            }
            catch (Exception)
            {
                // Any exception in the block causes a retry, whether it comes from a lookup or
                // from the connection builder. Example: on a fresh instance the budget starts at
                // 3, so the first call leaves 2, a failure retries with 1, another retries with 0,
                // and the third failure throws a message formatted with the id.
                if (getLoproDataConut > 0)
                    setLoproConnection(loproId);
                else
                    throw new Exception(string.Format(StringTable.a(-1128269889), loproId));
            }
        }

        /// <summary>
        /// Metodo para obtener respuesta en formato JSON
        /// </summary>
        /// <param name="data">Tabla de datos</param>
        /// <returns>Cadena json</returns>
        private string getResponseJSON(DataTable data)
        {
            DataColumnCollection columns;
            StringBuilder stringBuilder;
            DataSet dataSet = new DataSet();
            // The rows are read back through Tables[0] from here on.
            dataSet.Merge(data);
            stringBuilder = new StringBuilder();
            if (dataSet != null)
            {
                // With rows, the output is a "d" header holding the first column's name and first
                // value, followed by a bracketed list of one object per row. Example: columns A
                // and B with rows (1,x) and (2,y) give
                // {"d":["A":"1",],[{"A":"1","B":"x"},{"A":"2","B":"y"}]}.
                if (dataSet.Tables[0].Rows.Count > 0)
                {
                    stringBuilder.Append('{');
                    stringBuilder.Append('"');
                    stringBuilder.Append('d');
                    stringBuilder.Append('"');
                    stringBuilder.Append(":[");
                    // Written before flNoParent and FileXML are removed, so the header uses the
                    // original first column even if that column is dropped afterwards.
                    stringBuilder.Append("\"" + dataSet.Tables[0].Columns[0].ColumnName.ToString() + "\":\"" + jsonString(dataSet.Tables[0].Rows[0][0].ToString()) + "\",");
                    try
                    {
                        // These two columns are left out of every row object. If removal throws,
                        // the exception is swallowed and the columns are written.
                        columns = dataSet.Tables[0].Columns;
                        if (columns.Contains("flNoParent"))
                            if (columns.CanRemove(columns["flNoParent"]))
                                columns.Remove("flNoParent");
                        if (columns.Contains("FileXML"))
                            if (columns.CanRemove(columns["FileXML"]))
                                columns.Remove("FileXML");
                    }
                    catch (Exception)
                    {
                    }
                    stringBuilder.Append("],");
                    stringBuilder.Append('[');
                    for (int rowIndex = 0; rowIndex < dataSet.Tables[0].Rows.Count; ++rowIndex)
                    {
                        stringBuilder.Append('{');
                        for (int columnIndex = 0; columnIndex < dataSet.Tables[0].Columns.Count; ++columnIndex)
                        {
                            // Every column except the last is followed by a comma, so each object
                            // ends without a trailing separator.
                            if (columnIndex < dataSet.Tables[0].Columns.Count - 1)
                            {
                                // For sComplemento and ProjectInfo, double quotes in the value
                                // become single quotes before escaping, so these values carry no
                                // escaped quotes.
                                if (dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() == "sComplemento" || dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() == "ProjectInfo")
                                    stringBuilder.Append("\"" + dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() + "\":\"" + jsonString(dataSet.Tables[0].Rows[rowIndex][columnIndex].ToString().Replace('"', '\'')) + "\",");
                                else
                                    stringBuilder.Append("\"" + dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() + "\":\"" + jsonString(dataSet.Tables[0].Rows[rowIndex][columnIndex].ToString()) + "\",");
                            }
                            else if (columnIndex == dataSet.Tables[0].Columns.Count - 1)
                            {
                                if (dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() == "sComplemento" || dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() == "ProjectInfo")
                                    stringBuilder.Append("\"" + dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() + "\":\"" + jsonString(dataSet.Tables[0].Rows[rowIndex][columnIndex].ToString().Replace('"', '\'')) + "\"");
                                else
                                    stringBuilder.Append("\"" + dataSet.Tables[0].Columns[columnIndex].ColumnName.ToString() + "\":\"" + jsonString(dataSet.Tables[0].Rows[rowIndex][columnIndex].ToString()) + "\"");
                            }
                        }
                        // Rows are joined with commas, and the last row closes without one.
                        if (rowIndex == dataSet.Tables[0].Rows.Count - 1)
                            stringBuilder.Append('}');
                        else
                            stringBuilder.Append("},");
                    }
                    stringBuilder.Append(']');
                    stringBuilder.Append('}');
                    return stringBuilder.ToString();
                }
            }
            // Reached when the table has no rows and yields {"d":["Pages":"0"],[]}.
            stringBuilder.Append('{');
            stringBuilder.Append('"');
            stringBuilder.Append('d');
            stringBuilder.Append('"');
            stringBuilder.Append(":[");
            stringBuilder.Append("\"Pages\":\"0\"],");
            stringBuilder.Append('[');
            stringBuilder.Append(']');
            stringBuilder.Append('}');
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Metodo para escribir un valor dentro de una cadena json
        /// </summary>
        /// <param name="value">Valor</param>
        /// <returns>Valor con sus diagonales invertidas y comillas escapadas</returns>
        private static string jsonString(string value)
        {
            // Backslashes are doubled before quotes are escaped. In the other order, the backslash
            // added for each quote would be doubled as well. Example: a"b\c becomes a\"b\\c.
            return value.Replace("\\", "\\\\").Replace("\"", "\\\"");
        }

        /// <summary>
        /// Metodo para obtener el mensaje de error en un formato established
        /// </summary>
        /// <param name="ex">Error Message</param>
        /// <returns>JSON Format</returns>
        public string responseError(string ex)
        {
            // Builds {["Error":"<ex>","Pages":"0"],[]}. Unlike getResponseJSON it has no "d" key,
            // and the message goes in as given, without jsonString.
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append('{');
            stringBuilder.Append("[");
            stringBuilder.Append("\"Error\":\"" + ex + "\",");
            stringBuilder.Append("\"Pages\":\"0\"");
            stringBuilder.Append("],");
            stringBuilder.Append("[");
            stringBuilder.Append(']');
            stringBuilder.Append('}');
            return stringBuilder.ToString();
        }

        #endregion

    }
}
