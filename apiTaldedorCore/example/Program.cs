/*
 * Runs one CLS_gComprobantesBAL query from the command line and prints its result. Argument 0 is
 * the connection string, argument 1 picks the mode, and the remaining arguments are parsed into
 * that call's parameters. A result is printed with exit code 0, a thrown exception prints the
 * BAL's error text with exit 1, and a bad mode or argument count prints the usage with exit 2.
 */
using System;
using System.Globalization;
using apiTaldedorCore.BussinesLayer;

namespace apiTaldedorCoreExample
{
    /// <summary>
    /// Does the web host's part: calls one public method of CLS_gComprobantesBAL with the arguments
    /// of the command line and prints what it returns; an error is printed as the BAL's error JSON.
    /// </summary>
    internal static class Program
    {
        private const string Usage =
            "apiTaldedorCoreExample <cadena de conexion> nomina <cancelada> <RFCEmisor> <serie> <fechaInicio> <fechaFin> <page> <getpages>\n" +
            "apiTaldedorCoreExample <cadena de conexion> paginas <cancelada> <RFCEmisor> <serie> <fechaInicio> <fechaFin> <page> <getpages>\n" +
            "apiTaldedorCoreExample <cadena de conexion> general <cancelada> <emisorRFC> <receptorRFC> <Origen> <TipoDocumento> <serie> <fechaInicio> <fechaFin> <page>\n" +
            "(fechas yyyy-MM-dd, cancelada true/false)";

        private static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine(Usage);
                return 2;
            }
            // Created outside the try so the catch block can still call responseError on it.
            CLS_gComprobantesBAL bal = new CLS_gComprobantesBAL();
            bal.ConnectionString = args[0];
            try
            {
                switch (args[1])
                {
                    case "nomina":
                        // break leaves only the switch, so a wrong count falls through to the
                        // usage and exit 2 below; "nomina" needs nine arguments, the connection
                        // string, the mode and seven values.
                        if (args.Length != 9) break;
                        Console.WriteLine(bal.consultaCfdisNomina(bool.Parse(args[2]), args[3], args[4], Date(args[5]), Date(args[6]), int.Parse(args[7]), int.Parse(args[8])));
                        return 0;
                    case "paginas":
                        if (args.Length != 9) break;
                        Console.WriteLine(bal.GetPages_Nom(bool.Parse(args[2]), args[3], args[4], Date(args[5]), Date(args[6]), int.Parse(args[7]), int.Parse(args[8])));
                        return 0;
                    case "general":
                        if (args.Length != 11) break;
                        Console.WriteLine(bal.consultaCfdisClientesProveedores(bool.Parse(args[2]), args[3], args[4], args[5], args[6], args[7], Date(args[8]), Date(args[9]), int.Parse(args[10])));
                        return 0;
                }
            }
            catch (Exception ex)
            {
                // Parse failures from bool.Parse, int.Parse or Date also land here, so malformed
                // values give exit 1, not 2.
                Console.WriteLine(bal.responseError(ex.Message));
                return 1;
            }
            Console.Error.WriteLine(Usage);
            return 2;
        }

        /// <summary>
        /// The format is exact, so a one-digit month or day throws FormatException, which Main
        /// reports as exit 1.
        /// </summary>
        private static DateTime Date(string text)
        {
            return DateTime.ParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture);
        }
    }
}
