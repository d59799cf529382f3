/*
 * Creates or updates two stored SQL-query report definitions through CLS_ReportBAL, each with a
 * fixed list of required filter questions. Both methods read the connection string set through
 * SetConnectionString, so it must be set first. Each looks the report up by name and reuses it
 * when it has a positive Id. It then overwrites the name, description, type and SQL, and saves
 * only when the report's ActualizarPorChk flag is set. SaveReportTemplate also fills a placeholder
 * in its SQL with a header table name looked up through CLS_MAESTRA.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System.Collections.Generic;

internal sealed class ReportPersister
{
	private string connectionString;

	/// <summary>
	/// Returns whatever SetConnectionString last stored; null until it is called.
	/// </summary>
	public string GetConnectionString()
	{
		return connectionString;
	}

	public void SetConnectionString(string value)
	{
		connectionString = value;
	}

	public int SaveReportTemplate()
	{
		int result = 0;
		// The header table name is looked up with the same connection string and substituted into
		// the template SQL below.
		string headerTableName = new CLS_MAESTRA
		{
			ConnectionString = GetConnectionString()
		}.GetHeaderTableName(StringTable.a(-1128270863));
		string sqlStatement = ReportResources.GetTemplateSql();
		// String.Replace substitutes every occurrence of the placeholder, not just the first.
		sqlStatement = sqlStatement.Replace(StringTable.a(-1128270877), headerTableName);
		CLS_ReportBAL reportBal = new CLS_ReportBAL();
		reportBal.ConnectionString = GetConnectionString();
		string reportName = StringTable.a(-1128270883);
		CLS_ReportInfo report = reportBal.GetReport(reportName);
		// A missing report, or one whose Id is zero or less, is replaced by a fresh
		// CLS_ReportInfo; otherwise the fetched record is edited in place.
		if (report == null || report.Id <= 0)
		{
			report = new CLS_ReportInfo();
		}
		report.Name = reportName;
		report.Description = StringTable.a(-1128270939);
		report.ReportType = CLS_ReportInfo.eReportType.SQLQuery;
		report.SQLStatement = sqlStatement;
		// Seven required questions; the first two share one field type with different compare
		// operators, and the rest pair one of two field types with a single shared operator.
		List<CLS_ReportQuestionInfo> questions = new List<CLS_ReportQuestionInfo>();
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128270949),
			FilterPrompt = StringTable.a(-1128270968),
			FieldType = StringTable.a(-1128271000),
			CompareOperator = StringTable.a(-1128271012),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271033),
			FilterPrompt = StringTable.a(-1128271052),
			FieldType = StringTable.a(-1128271000),
			CompareOperator = StringTable.a(-1128271062),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271075),
			FilterPrompt = StringTable.a(-1128271102),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271124),
			FilterPrompt = StringTable.a(-1128271137),
			FieldType = StringTable.a(-1128271153),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271182),
			FilterPrompt = StringTable.a(-1128271199),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271211),
			FilterPrompt = StringTable.a(-1128271207),
			FieldType = StringTable.a(-1128271153),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271230),
			FilterPrompt = StringTable.a(-1128271246),
			FieldType = StringTable.a(-1128271153),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		// Nothing is saved when ActualizarPorChk is false, and the method then returns 0 unless
		// the report already had a positive Id.
		if (report.ActualizarPorChk)
		{
			result = reportBal.Save(report, questions);
		}
		// A positive Id overrides Save's return value: an existing report with Id 12 returns 12
		// whatever Save returned, while a report with Id 0 returns Save's result.
		if (report.Id > 0)
		{
			result = report.Id;
		}
		return result;
	}

	public int SaveReport()
	{
		int result = 0;
		// This SQL is used as loaded, with no placeholder substitution.
		string sqlStatement = ReportResources.GetQuerySql();
		CLS_ReportBAL reportBal = new CLS_ReportBAL
		{
			ConnectionString = GetConnectionString()
		};
		string reportName = StringTable.a(-1128271261);
		CLS_ReportInfo report = reportBal.GetReport(reportName);
		if (report == null || report.Id <= 0)
		{
			report = new CLS_ReportInfo();
		}
		report.Name = reportName;
		report.Description = StringTable.a(-1128271285);
		report.ReportType = CLS_ReportInfo.eReportType.SQLQuery;
		report.SQLStatement = sqlStatement;
		// Ten required questions: the first two match SaveReportTemplate's first two, the last
		// four match its third to sixth, and the middle four are specific to this report.
		List<CLS_ReportQuestionInfo> questions = new List<CLS_ReportQuestionInfo>();
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128270949),
			FilterPrompt = StringTable.a(-1128270968),
			FieldType = StringTable.a(-1128271000),
			CompareOperator = StringTable.a(-1128271012),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271033),
			FilterPrompt = StringTable.a(-1128271052),
			FieldType = StringTable.a(-1128271000),
			CompareOperator = StringTable.a(-1128271062),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271332),
			FilterPrompt = StringTable.a(-1128271358),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271375),
			FilterPrompt = StringTable.a(-1128271389),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271398),
			FilterPrompt = StringTable.a(-1128271433),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271456),
			FilterPrompt = StringTable.a(-1128271469),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271075),
			FilterPrompt = StringTable.a(-1128271102),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271124),
			FilterPrompt = StringTable.a(-1128271137),
			FieldType = StringTable.a(-1128271153),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271182),
			FilterPrompt = StringTable.a(-1128271199),
			FieldType = StringTable.a(-1128271120),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		questions.Add(new CLS_ReportQuestionInfo
		{
			FilterName = StringTable.a(-1128271211),
			FilterPrompt = StringTable.a(-1128271207),
			FieldType = StringTable.a(-1128271153),
			CompareOperator = StringTable.a(-1128271132),
			Obligatorio = true
		});
		// Same save rule as SaveReportTemplate: save only when the flag is set, then prefer a
		// positive report Id over Save's result.
		if (report.ActualizarPorChk)
		{
			result = reportBal.Save(report, questions);
		}
		if (report.Id > 0)
		{
			result = report.Id;
		}
		return result;
	}
}
