Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports System.Text

Namespace CHK_NET.DataLayer

    Public Class CLS_LocalLicense

#Region "CONSTANTS"

        ''' <summary>
        ''' Column names of the licence table. The KEY_ prefix marks the licence id and project id
        ''' columns. The row reader looks up values by these names, and the INSERT and UPDATE
        ''' builders use them too, so renaming one here changes every query.
        ''' </summary>
        Const KEY_FIELD_LICENSE As String = "LICNID"
        Const KEY_FIELD_PROJECT As String = "PROJID"
        Const FIELD_CLNID As String = "CLNID"
        Const FIELD_CLTYPE As String = "CLTYPE"
        Const FIELD_XPRDT As String = "XPRDT"
        Const FIELD_LSTVRFDT As String = "LSTVRFDT"
        Const FIELD_ISLIBRARY As String = "ISLIBRARY"
        Const FIELD_LICCD As String = "LICCD"
        Const FIELD_LICSTA As String = "LICSTA"
        Const FIELD_LICTYP As String = "LICTYP"
        Const FIELD_MXPJT As String = "MXPJT"
        Const FIELD_MXUSRS As String = "MXUSRS"
        Const FIELD_PDTCN As String = "PDTCN"
        Const FIELD_PRJNM As String = "PRJNM"

        ' One-row table of the local licence in the System database; every value is stored encrypted.
        Const MY_BASIC_INSERT_HEADER As String = "INSERT INTO PROCNASALOCALLICENSE ({0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13})"
        ''' <summary>
        ''' The VALUES clause is built in pieces that must fill the fourteen header slots. This
        ''' opener gives three values, each CONDITION_STRING fragment gives three more, and the
        ''' CONDITION fragment gives the last two. Used as the builders use them, that is 3 + 3 + 3
        ''' + 3 + 2 = 14. Each value is wrapped in single quotes, so every encrypted column is sent
        ''' as a text literal.
        ''' </summary>
        Const MY_BASIC_INSERT_VALUES As String = "VALUES ('{0}', '{1}', '{2}'"
        Const MY_BASIC_INSERT_CONDITION_STRING As String = ", '{0}', '{1}', '{2}'"
        Const MY_BASIC_INSERT_CONDITION As String = ", '{0}', '{1}'"
        Const MY_BASIC_INSERT_END As String = ")"
        Const MY_BASIC_UPDATE_KEY As String = "UPDATE PROCNASALOCALLICENSE SET {0} = '{1}'"
        Const MY_BASIC_UPDATE_CONDITION As String = ", {0} = '{1}'"
        Const MY_BASIC_UPDATE_WHERE As String = "WHERE {0} = '{1}'"
        Const MY_BASIC_UPDATE_END As String = "SELECT @@ROWCOUNT"

#End Region

#Region "ENTITY-DATATABLE CASTING AND VICEVERSA"

        ''' <summary>
        ''' Loads the stored licence using the SELECT script held in the project resources, run
        ''' against the System connection string. Returns Nothing when no table or no rows come
        ''' back. Otherwise only the first row is mapped, matching the single-record rule of this
        ''' table.
        ''' </summary>
        Public Function GetEntityObject() As CLS_LocalLicenseInfo
            Dim _LocalLicenseTable As DataTable
            Dim _HasData As Boolean
            Dim _LocalLicenseInfo As CLS_LocalLicenseInfo = Nothing

            Try
                _LocalLicenseTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(My.Resources.SELECTPROCNASALOCALLICENSE, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                _HasData = If(_LocalLicenseTable IsNot Nothing, _LocalLicenseTable.Rows.Count > 0, False)

                If _HasData Then
                    _LocalLicenseInfo = GET_LOCAL_LICENSE_ENTITY(_LocalLicenseTable.Rows(0))
                End If

            Catch ex As Exception
                ' Callers get a new plain Exception carrying only the formatted message, after it
                ' is written to the console. The original exception type and stack trace are not
                ' passed on, and the other methods here follow the same pattern.
                Dim WarningMsg As String = String.Format(GBL_AREA_NAMESPACE_CHK_NET, ex.Message)
                Console.WriteLine(WarningMsg)
                Throw New Exception(WarningMsg)
            End Try

            Return _LocalLicenseInfo
        End Function

        ''' <summary>
        ''' Decrypts each column of the row into a new entity. The row must carry every listed
        ''' column, and each decrypted date must match FORMAT_STR_DATETIME exactly, or the whole
        ''' load fails. Only IsLibrary is tolerated as unreadable. A Nothing row yields Nothing.
        ''' </summary>
        Private Function GET_LOCAL_LICENSE_ENTITY(_LocalLicenseRow As DataRow) As CLS_LocalLicenseInfo
            Dim _LocalLicenseInfo As CLS_LocalLicenseInfo = Nothing
            Dim _HasData As Boolean

            Try
                _HasData = _LocalLicenseRow IsNot Nothing

                If _HasData Then
                    _LocalLicenseInfo = New CLS_LocalLicenseInfo With {
                        .ClientId = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_CLNID).ToString),
                        .ClientType = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_CLTYPE).ToString),
                        .ExpirationDate = CAST_STRING_TO_DATE(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_XPRDT).ToString))
                    }

                    With _LocalLicenseInfo
                        .LastVerification = CAST_STRING_TO_DATE(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_LSTVRFDT).ToString))

                        ' IsLibrary is read under its own empty handler. A missing column, a
                        ' failed decryption or an unconvertible value is ignored, and the property
                        ' keeps the value the new entity already had. This lets rows lacking that
                        ' column still load.
                        Try
                            .IsLibrary = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_ISLIBRARY).ToString)
                        Catch ex As Exception
                        End Try

                        .LicenseCode = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_LICCD).ToString)
                        .LicenseId = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(KEY_FIELD_LICENSE).ToString)
                        .LicenseStatus = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_LICSTA).ToString)
                        .LicenseType = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_LICTYP).ToString)
                        .MaxProjects = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_MXPJT).ToString)
                        .MaxUsers = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_MXUSRS).ToString)
                        .ProductVersion = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_PDTCN).ToString)
                        .ProjectId = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(KEY_FIELD_PROJECT).ToString)
                        .ProjectName = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(_LocalLicenseRow(FIELD_PRJNM).ToString)
                    End With

                End If

            Catch ex As Exception
                Dim WarningMsg As String = String.Format(GBL_AREA_NAMESPACE_CHK_NET, ex.Message)
                Console.WriteLine(WarningMsg)
                Throw New Exception(WarningMsg)
            End Try

            Return _LocalLicenseInfo
        End Function

        ''' <summary>
        ''' Formats a Date as text with FORMAT_STR_DATETIME. The writers pass ExpirationDate and
        ''' LastVerification through this before encrypting, so the stored text is exactly what the
        ''' String overload below has to parse back.
        ''' </summary>
        Private Function CAST_STRING_TO_DATE(_Value As Date) As String
            Dim _DateNow As String
            _DateNow = Format(_Value, FORMAT_STR_DATETIME)
            Return _DateNow
        End Function

        ''' <summary>
        ''' ParseExact throws a FormatException unless the decrypted text matches
        ''' FORMAT_STR_DATETIME exactly under the current culture. Dates written by the Date
        ''' overload under the same culture round-trip.
        ''' </summary>
        Private Function CAST_STRING_TO_DATE(_Value As String) As DateTime
            Return DateTime.ParseExact(_Value, FORMAT_STR_DATETIME, System.Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Builds the INSERT used by Save, with the same columns and value order as Insert. For a
        ''' Nothing entity it returns an empty string, so the caller's batch then contains no
        ''' insert.
        ''' </summary>
        Private Function GET_REPLACE_LOCAL_LICENSE_QUERY(_LocalLicenseInfo As CLS_LocalLicenseInfo) As String
            Dim _QueryRead As String = String.Empty

            Try
                Dim _Query As New StringBuilder

                If _LocalLicenseInfo IsNot Nothing Then
                    ' This column order is the contract for the value fragments below. ISLIBRARY
                    ' comes before LSTVRFDT, the licence id is seventh and the project id is
                    ' thirteenth, so any reordering here must be mirrored in the values.
                    _Query.AppendLine(String.Format(MY_BASIC_INSERT_HEADER, FIELD_CLNID, FIELD_CLTYPE, FIELD_XPRDT, FIELD_ISLIBRARY, FIELD_LSTVRFDT, FIELD_LICCD,
                                                    KEY_FIELD_LICENSE, FIELD_LICSTA, FIELD_LICTYP, FIELD_MXPJT, FIELD_MXUSRS, FIELD_PDTCN, KEY_FIELD_PROJECT, FIELD_PRJNM))
                    _Query.AppendLine(String.Format(MY_BASIC_INSERT_VALUES,
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.ClientId),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.ClientType),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(CAST_STRING_TO_DATE(_LocalLicenseInfo.ExpirationDate))))
                    ' IsLibrary is written as 1 or 0 before encryption, so True is stored as the
                    ' encrypted text of 1. The reader assigns the decrypted text straight back to
                    ' the property.
                    _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION_STRING,
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(IIf(_LocalLicenseInfo.IsLibrary, 1, 0)),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(CAST_STRING_TO_DATE(_LocalLicenseInfo.LastVerification)),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.LicenseCode)))
                    _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION_STRING,
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.LicenseId),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.LicenseStatus),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.LicenseType)))
                    _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION_STRING,
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.MaxProjects),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.MaxUsers),
                                                    PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.ProductVersion)))
                    ' The closing fragment supplies project id and project name, bringing the
                    ' value count to fourteen.
                    _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.ProjectId), PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(_LocalLicenseInfo.ProjectName)))
                    _Query.AppendLine(MY_BASIC_INSERT_END)
                End If

                _QueryRead = _Query.ToString
            Catch ex As Exception
                Dim WarningMsg As String = String.Format(GBL_AREA_NAMESPACE_CHK_NET, ex.Message)
                Console.WriteLine(WarningMsg)
                Throw New Exception(WarningMsg)
            End Try

            Return _QueryRead
        End Function

#End Region

#Region "INSERT-UPDATE-DELETE"

        ''' <summary>
        ''' Adds one licence row without deleting existing rows, unlike Save. Returns 1 once
        ''' ExecuteScalar completes without an exception, and 0 when the entity is Nothing. The
        ''' scalar returned by the database is ignored.
        ''' </summary>
        Public Function Insert(LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
            Dim _Query As StringBuilder
            Dim _Result As Integer
            Dim _HasData As Boolean
            Try
                _HasData = LocalLicenseInfo IsNot Nothing

                If _HasData Then
                    _Query = New StringBuilder
                    With LocalLicenseInfo
                        ' Must stay in step with GET_REPLACE_LOCAL_LICENSE_QUERY, since both list
                        ' the same columns and fill them in the same order.
                        _Query.AppendLine(String.Format(MY_BASIC_INSERT_HEADER, FIELD_CLNID, FIELD_CLTYPE, FIELD_XPRDT, FIELD_ISLIBRARY, FIELD_LSTVRFDT, FIELD_LICCD,
                                                        KEY_FIELD_LICENSE, FIELD_LICSTA, FIELD_LICTYP, FIELD_MXPJT, FIELD_MXUSRS, FIELD_PDTCN, KEY_FIELD_PROJECT, FIELD_PRJNM))
                        _Query.AppendLine(String.Format(MY_BASIC_INSERT_VALUES,
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ClientId),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ClientType),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(CAST_STRING_TO_DATE(.ExpirationDate))))
                        _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION_STRING,
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(IIf(.IsLibrary, 1, 0)),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(CAST_STRING_TO_DATE(.LastVerification)),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseCode)))
                        _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION_STRING,
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseId),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseStatus),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseType)))
                        _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION_STRING,
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.MaxProjects),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.MaxUsers),
                                                        PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ProductVersion)))
                        _Query.AppendLine(String.Format(MY_BASIC_INSERT_CONDITION, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ProjectId), PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ProjectName)))
                        _Query.AppendLine(MY_BASIC_INSERT_END)
                    End With

                    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(_Query.ToString(), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    _Result = 1
                End If

            Catch ex As Exception
                Dim WarningMsg As String = String.Format(GBL_AREA_NAMESPACE_CHK_NET, ex.Message)
                Console.WriteLine(WarningMsg)
                Throw New Exception(WarningMsg)
            End Try

            Return _Result
        End Function

        Public Function Update(LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
            Dim _Query As StringBuilder
            Dim _HasData As Boolean
            Dim _Result As Integer
            Try
                _HasData = LocalLicenseInfo IsNot Nothing
                If _HasData Then
                    _Query = New StringBuilder
                    With LocalLicenseInfo
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_KEY, FIELD_CLNID, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ClientId)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_CLTYPE, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ClientType)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_XPRDT, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(CAST_STRING_TO_DATE(.ExpirationDate))))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_ISLIBRARY, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(IIf(.IsLibrary, 1, 0))))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_LSTVRFDT, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(CAST_STRING_TO_DATE(.LastVerification))))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_LICCD, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseCode)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, KEY_FIELD_LICENSE, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseId)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_LICSTA, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseStatus)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_LICTYP, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseType)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_MXPJT, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.MaxProjects)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_MXUSRS, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.MaxUsers)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, FIELD_PDTCN, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ProductVersion)))
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_CONDITION, KEY_FIELD_PROJECT, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ProjectId)))
                        ' This fragment has no leading comma, so the SET list ends at PROJID.
                        ' AppendLine puts WHERE on its own line, which SQL treats as whitespace.
                        _Query.AppendLine(String.Format(MY_BASIC_UPDATE_WHERE, FIELD_PRJNM, PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.ProjectName)))
                        _Query.AppendLine(MY_BASIC_UPDATE_END)
                    End With

                    _Result = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(_Query.ToString(), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End If
            Catch ex As Exception
                Dim WarningMsg As String = String.Format(GBL_AREA_NAMESPACE_CHK_NET, ex.Message)
                Console.WriteLine(WarningMsg)
                Throw New Exception(WarningMsg)
            End Try

            Return _Result
        End Function

        ''' <summary>
        ''' Replaces the table contents in one batch: the resource delete script runs first, then
        ''' the INSERT from GET_REPLACE_LOCAL_LICENSE_QUERY. Returns the entity's ProjectId
        ''' converted to Integer. With a Nothing entity the batch holds only the delete, and reading
        ''' ProjectId then throws, so the call fails after the table has been emptied.
        ''' </summary>
        Public Function Save(LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
            Dim _LocalLicenseInfo As Integer
            Dim _Query As StringBuilder

            Try
                'Esto trunca la tabla para que no haya historial. en esta tabla siempre debera haber solo 1 registro
                _Query = New StringBuilder(My.Resources.DELETEPROCNASALOCALLICENSE)
                ' The line break makes the INSERT start on its own line, whatever the resource
                ' text ends with.
                _Query.AppendLine()
                _Query.AppendLine(GET_REPLACE_LOCAL_LICENSE_QUERY(LocalLicenseInfo))

                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(_Query.ToString(), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                _LocalLicenseInfo = LocalLicenseInfo.ProjectId
            Catch ex As Exception
                Dim WarningMsg As String = String.Format(GBL_AREA_NAMESPACE_CHK_NET, ex.Message)
                Console.WriteLine(WarningMsg)
                Throw New Exception(WarningMsg)
            End Try

            Return _LocalLicenseInfo
        End Function

        ''' <summary>
        ''' Pushes licence limits from a CLS_LicenseInfo into the DbMinetra database through its own
        ''' connection string, not the System database used above. The batch calls the lock
        ''' procedure with the serial key and recreates the package specification. It then updates
        ''' the CORPORATE_KP row with SURROGATE_ID_CODE 1 one column at a time and commits. Returns
        ''' the batch scalar converted to Integer. Failures are not logged to the console and are
        ''' rethrown with a Spanish message prefix.
        ''' </summary>
        Public Function SaveDbMinetraLocal(LicenseInfo As CLS_LicenseInfo) As Integer
            Dim _LocalLicenseInfo As Integer
            Dim _Query As StringBuilder

            Try
                _Query = New StringBuilder
                ' Single quotes in the serial key are doubled, so a key such as A'B is sent as
                ' 'A''B' and stays one literal. The REGISTRATION_KEY update applies the same
                ' escaping.
                _Query.AppendFormat("PROCNASA_UPGRADE_LOCK_RESOURCES('{0}');" & vbCrLf, Replace(LicenseInfo.SerialKey, "'", "''"))

                ' The package specification declares a single procedure, UPGRADE_CODE_LICENSE.
                _Query.Append("CREATE OR REPLACE NONEDITIONABLE PACKAGE KP_EVOLUTION_P IS" & vbCrLf)
                _Query.Append("PROCEDURE UPGRADE_CODE_LICENSE;" & vbCrLf)
                _Query.Append("END KP_EVOLUTION_P;")

                _Query.AppendFormat("UPDATE PROCNASA_LOCAL.CORPORATE_KP SET REGISTRATION_KEY = '{0}' WHERE SURROGATE_ID_CODE = 1;" & vbCrLf, Replace(LicenseInfo.SerialKey, "'", "''"))
                ' MaximumProjects and MaximumUsers are quoted as they are, with no quote doubling,
                ' so the columns receive their text form.
                _Query.AppendFormat("UPDATE PROCNASA_LOCAL.CORPORATE_KP SET MAXIMUM_PROJECTS = '{0}' WHERE SURROGATE_ID_CODE = 1;" & vbCrLf, LicenseInfo.MaximumProjects)
                _Query.AppendFormat("UPDATE PROCNASA_LOCAL.CORPORATE_KP SET MAXIMUM_USERS = '{0}' WHERE SURROGATE_ID_CODE = 1;" & vbCrLf, LicenseInfo.MaximumUsers)
                ' The expiry is written as two-digit day, abbreviated month and two-digit year to
                ' fit the DD-MON-YY mask. Appending 23:59:59 keeps the licence valid until the
                ' last second of that day. ToString takes the month abbreviation from the current
                ' culture, so it must be one the database session accepts.
                _Query.AppendFormat("UPDATE PROCNASA_LOCAL.CORPORATE_KP SET EXPIRATION_DATE = TO_DATE('{0} 23:59:59', 'DD-MON-YY HH24:MI:SS') WHERE SURROGATE_ID_CODE = 1;" & vbCrLf, LicenseInfo.ExpirationDate.ToString("dd-MMM-yy"))
                ' COMMIT makes the four CORPORATE_KP updates permanent within the same batch.
                _Query.Append("COMMIT;")

                _LocalLicenseInfo = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(_Query.ToString(), PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("Ha ocurrido un error: '{0}'", ex.Message))
            End Try

            Return _LocalLicenseInfo
        End Function

#End Region

    End Class
End Namespace
