/*
 * Applies versioned SQL updates, described in XML, to a SQLite specification database. A caller
 * loads the update description with LoadUpdateXmlFile and opens a database with LoadSpecFile, then
 * calls Update. Update reads the database's current version from the Document table, selects the
 * actions whose version lies above it and at or below a target, and runs their SQL statements in
 * version order inside one transaction. The connection field is shared by the properties and
 * Update; each opens it for its own work and closes it again in a finally block, so it stays
 * closed between calls. Outcomes go back as an UpdateResult plus a message string, and the steps
 * are logged through the Logging class.
 */
using System.Linq;
using System.Data.SQLite;
using System.Xml.Linq;
using QUAVOVEXLogging;
using System.Text;
using System;
using System.Collections.Generic;
using IxroTec.Properties;

namespace IxroTec
{
    /// <summary>
    /// Holds one update description and at most one database connection at a time; loading another
    /// database disposes the previous connection first.
    /// </summary>
    public class clsSpecificationUpdater
    {
        #region Variables

        /// <summary>
        /// Path of the loaded database, stored through the FilePath setter.
        /// </summary>
        private string m_strFilePath = string.Empty;
        /// <summary>
        /// Null until LoadSpecFile succeeds and again after DisconnectFromSpec; the getters return
        /// an empty string and Update fails while it is null.
        /// </summary>
        private SQLiteConnection m_sqlConn = null;
        /// <summary>
        /// Root of the update description. Its action children carry a version attribute and
        /// contain transaction elements whose text is SQL, with optional rowsAffected and desc
        /// attributes. It is null until LoadUpdateXmlFile succeeds, and Update refuses to run
        /// without it.
        /// </summary>
        private XElement m_xUpdateActions = null;

        /// <summary>
        /// Messages handed back to the caller of Update through its ref parameter.
        /// </summary>
        private const string UPDATE_INFO_XML_FILE_NOT_LOADED = "XML file not loaded";
        private const string UPDATE_INFO_SPEC_FILE_NOT_LOADED = "Specification file not loaded";
        private const string UPDATE_INFO_UPDATE_NOT_REQUIRED = "Update not require - specification file is the same version as the update version";
        private const string UPDATE_INFO_NO_ACTIONS_FOUND = "No actions found for specification";
        private const string UPDATE_INFO_NO_TRANSACTIONS_FOUND = "No transactions found for actions";
        private const string UPDATE_INFO_COMMITTED_CHANGES = "Commited changes to datbase";

        /// <summary>
        /// Element and attribute names looked up in the update description.
        /// </summary>
        private const string XML_ELEMENT_TEXT_ACTION = "action";
        private const string XML_ELEMENT_TEXT_TRANSACTION = "transaction";
        private const string XML_ELEMENT_TEXT_VERSION = "version";
        private const string XML_ELEMENT_TEXT_ROWSAFFECTED = "rowsAffected";
        private const string XML_ELEMENT_TEXT_DESC = "desc";    

        #endregion

        #region Enumerations

        /// <summary>
        /// Outcome of Update: a rows-affected mismatch or an already matching version gives the
        /// middle value, and any failure, including a failed commit, gives FAILED.
        /// </summary>
        public enum UpdateResult
        {
            FAILED,
            SUCCEEDED_WITH_WARNINGS,
            SUCCEEDED
        }

        #endregion

        #region Properties

        public string FilePath
        {
            get { return m_strFilePath; }
            set
            {
                // Null or empty values are ignored, so the stored path keeps its previous value in
                // that case.
                if (!string.IsNullOrEmpty(value)) m_strFilePath = value;
            }
        }

        /// <summary>
        /// Reads the Title column of the Document table, opening the shared connection for this
        /// read only. With several rows the loop keeps the last row's value; with no rows, no
        /// loaded database or an error, the result is an empty string, and errors are logged rather
        /// than thrown.
        /// </summary>
        public string SpecTitle
        {
            get
            {
                string strResult = string.Empty;
                if (m_sqlConn != null)
                {
                    try
                    {
                        m_sqlConn.Open();
                        SQLiteCommand sqlComm = new SQLiteCommand("SELECT Title FROM Document;", m_sqlConn);
                        SQLiteDataReader sqlReader = sqlComm.ExecuteReader();

                        while (sqlReader.Read()) strResult = sqlReader.GetString(0);

                        sqlReader.Close();
                    }
                    catch (Exception er)
                    {
                        Logging.WriteLogEntry(er);
                        Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                            "Failed to get title: " + er.Message);
                    }
                    finally
                    {
                        if (m_sqlConn != null) m_sqlConn.Close();
                    }
                }

                return strResult;
            }
        }

        /// <summary>
        /// Reads and writes the DatabaseVersion column of Document as text; Update parses this text
        /// as a Version, so an empty result here makes Update fail with the version-parse message.
        /// </summary>
        public string FileVersion
        {
            get
            {
                string strResult = string.Empty;
                if (m_sqlConn != null)
                {
                    try
                    {
                        m_sqlConn.Open();
                        SQLiteCommand sqlComm = new SQLiteCommand("SELECT DatabaseVersion FROM Document;", m_sqlConn);
                        SQLiteDataReader sqlReader = sqlComm.ExecuteReader();

                        // Keeps the value of the last row read; with an empty table strResult
                        // stays empty.
                        while (sqlReader.Read()) { strResult = sqlReader.GetString(0); }
                        
                        sqlReader.Close();
                    }
                    catch (Exception er)
                    {
                        Logging.WriteLogEntry(er);
                        Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                            "Failed to get database version: " + er.Message);
                    }
                    finally
                    {
                        if (m_sqlConn != null) m_sqlConn.Close();
                    }
                }

                return strResult;
            }
            set
            {
                // If no database is loaded, Open on the null field throws and the error is logged
                // rather than raised.
                string strDBVersion = value;
                try
                {
                    m_sqlConn.Open();
                    // The statement has no WHERE clause, so it writes the value into every row of
                    // Document; a count other than one is only reported on the console.
                    string strUpdateStatement = "UPDATE Document SET DatabaseVersion = @version;";

                    SQLiteCommand sqlComm = new SQLiteCommand(strUpdateStatement, m_sqlConn);
                    // The version is passed as a parameter rather than joined into the SQL text.
                    sqlComm.Parameters.AddWithValue("@version", strDBVersion);
                    int intRowsAffected = sqlComm.ExecuteNonQuery();

                    if (intRowsAffected != 1) Console.WriteLine("Either didn't work or there's too many rows in the table");
                }
                catch (Exception er)
                {
                    Logging.WriteLogEntry(er);
                    Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                        "Failed to set database version: " + er.Message);   
                }
                finally
                {
                    if (m_sqlConn != null) m_sqlConn.Close();
                }
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Sets up the logging trace listener that the later log calls write through; the finalizer
        /// disposes it when the instance is collected.
        /// </summary>
        public clsSpecificationUpdater()
        {
            Logging.InitialiseTraceListener();
        }

        ~clsSpecificationUpdater()
        {
            Logging.DisposeTraceListener();
        }

        /// <summary>
        /// Loads the description into m_xUpdateActions, trying the given file first and falling
        /// back to the embedded resource when no path is given, the file does not exist, or loading
        /// it fails. Returns true when either source loaded. A failed load leaves the previous
        /// description in place, since the field is only assigned after a load succeeds.
        /// </summary>
        public bool LoadUpdateXmlFile(string strAltUpdateActionsFile = "")
        {
            bool blnResult = false;

            // Use file from param if exists
            try
            {
                if (!string.IsNullOrEmpty(strAltUpdateActionsFile) && System.IO.File.Exists(strAltUpdateActionsFile))
                {
                    try
                    {
                        m_xUpdateActions = XElement.Load(strAltUpdateActionsFile);

                        Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                            "Loaded alternative update actions file at " + strAltUpdateActionsFile);
                          
                        blnResult = true;
                    }
                    catch (Exception er)
                    {
                        Logging.WriteLogEntry(er);
                        Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                            "Failed to load alternative update actions file: " + er.Message);
                      
                        // Only errors carrying an inner exception are raised; others are logged
                        // and the embedded file is tried. The FormatException thrown here is
                        // caught by the outer catch, which wraps its inner exception again, so the
                        // caller receives a plain Exception with the 'Failed to check' message.
                        if (er.InnerException != null)
                        {
                            throw new System.FormatException(
                                string.Format("Failed to load XML file at '{0}'", strAltUpdateActionsFile),
                                er.InnerException);
                        }
                    }
                }
            }
            catch (Exception er)
            {
                Logging.WriteLogEntry(er);
                Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                    "Failed to check if alternative update actions file existed: " + er.Message);
                 
                if (er.InnerException != null)
                {
                    throw new Exception(
                        string.Format("Failed to check if file at '{0}' existed", strAltUpdateActionsFile),
                        er.InnerException);
                }
            }

            // Default to embedded XML file if no alt file
            if (blnResult == false)
            {
                // Reached when no usable alternative path was given, or its load failed without an
                // inner exception.
                try
                {
                    m_xUpdateActions = XElement.Parse(Resources.xmlUpdateActions);
                    
                    Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                        "Loaded embedded update actions file");

                    blnResult = true;
                }
                catch (Exception er)
                {
                    Logging.WriteLogEntry(er);
                    Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                        "Failed to load embedded update actions file: " + er.Message);

                    // As above, a parse error without an inner exception is only logged, and the
                    // method then returns false.
                    if (er.InnerException != null)
                    {
                        throw new Exception(
                            "Failed to load embedded XML file: ",
                            er.InnerException);
                    }
                }
            }

            return blnResult;
        }

        /// <summary>
        /// Replaces any current connection with one built from the path. The constructor does not
        /// open the database, so the file is first touched by a later property read or Update; the
        /// result is false only if building the connection throws.
        /// </summary>
        public bool LoadSpecFile(string strSpecFile)
        {
            bool blnResult = false;

            // Disposing the previous connection first means one instance works on one database at
            // a time.
            DisconnectFromSpec();
            try
            {
                m_sqlConn = new SQLiteConnection(string.Format(@"Data Source={0};Version=3;", strSpecFile));
                FilePath = strSpecFile;
                blnResult = true;
            }
            catch (Exception er)
            {
                Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                    "Failed to load file: " + er.Message);
            }

            return blnResult;
        }

        /// <summary>
        /// Closes and disposes the connection and clears the field. An exception from Close or
        /// Dispose is swallowed, and in that case the field keeps its old value.
        /// </summary>
        public void DisconnectFromSpec()
        {
            if (m_sqlConn != null)
            {
                try
                {
                    m_sqlConn.Close();
                    m_sqlConn.Dispose();
                    m_sqlConn = null;
                }
                catch { }
            }

            FilePath = string.Empty;
        }

        /// <summary>
        /// Runs every action whose version lies above the database's version and at or below
        /// objUpdateVersion, in ascending version order, inside one SQLite transaction.
        /// strUpdateInfo starts as the committed message and is overwritten by each warning or
        /// failure, so it ends with the last event. Example: with a database at 1.2 and actions
        /// 1.1, 1.3 and 2.0, a null target runs 1.3 then 2.0, and a target of 1.3 runs only 1.3.
        /// </summary>
        public UpdateResult Update(ref string strUpdateInfo, Version objUpdateVersion = null)
        {
            UpdateResult objResult = UpdateResult.SUCCEEDED;
            strUpdateInfo = UPDATE_INFO_COMMITTED_CHANGES;

            // Local variables
            Version objSpecVersion = null;

            #region Validate
            // Both loads must have happened first; each missing one gives FAILED without touching
            // the database.
            if (m_xUpdateActions == null)
            {
                Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                    UPDATE_INFO_XML_FILE_NOT_LOADED);
                strUpdateInfo = UPDATE_INFO_XML_FILE_NOT_LOADED;
                return UpdateResult.FAILED;
            }

            if (m_sqlConn == null)
            {
                Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                    UPDATE_INFO_SPEC_FILE_NOT_LOADED);
                strUpdateInfo = UPDATE_INFO_SPEC_FILE_NOT_LOADED;
                return UpdateResult.FAILED;
            }
            #endregion

            // FileVersion is read before this method opens the connection itself, and the getter
            // closes it again when done. An empty or non-numeric stored version makes the Version
            // constructor throw, which the outer catch reports as a version-parse failure.
            try
            {
                #region Check Update / Spec File Versions
                // Fix any dodgy version numbers
                objSpecVersion = new Version(FileVersion);

                int intMajor = objSpecVersion.Major;
                int intMinor = objSpecVersion.Minor;
                int intBuild = objSpecVersion.Build;
                int intRevision = objSpecVersion.Revision;

                if (intMajor < 0) intMajor = 0;
                if (intMinor < 0) intMinor = 0;
                if (intBuild < 0) intBuild = 0;
                if (intRevision < 0) intRevision = 0;

                objSpecVersion = new Version(intMajor, intMinor, intBuild, intRevision);

                // If we haven't specified a version, do all updates
                if (objUpdateVersion == null) objUpdateVersion = new Version(int.MaxValue, int.MaxValue, int.MaxValue, int.MaxValue);

                // If versions are matched, return
                if (objSpecVersion == objUpdateVersion)
                {
                    // Version compares by value, so a database already at the target stops here
                    // with a warning. A database above the target is not caught here; it finds no
                    // actions in range and is reported as FAILED.
                    Logging.WriteLogEntry(Logging.enumItemSeverity.WARNING,
                        UPDATE_INFO_UPDATE_NOT_REQUIRED);
                    strUpdateInfo = UPDATE_INFO_UPDATE_NOT_REQUIRED;
                    return UpdateResult.SUCCEEDED_WITH_WARNINGS;
                } 
                #endregion

                try
                {
                    // Get ordered list of updates that fit between objSpecVersion and objUpdateVersion
                    IEnumerable<XElement> xNewActions =
                        from elmActions in
                            m_xUpdateActions.Elements(XML_ELEMENT_TEXT_ACTION).OrderBy(
                            (elmActions) => Version.Parse(elmActions.Attribute(XML_ELEMENT_TEXT_VERSION).Value))

                        where Version.Parse(elmActions.Attribute(XML_ELEMENT_TEXT_VERSION).Value) > objSpecVersion &&
                              Version.Parse(elmActions.Attribute(XML_ELEMENT_TEXT_VERSION).Value) <= objUpdateVersion
                        select elmActions;

                    #region Process Action
                    // The query is deferred, so it is evaluated here and again by the foreach
                    // below, each time re-parsing the version attributes.
                    if (xNewActions.Any())
                    {
                        // SQL variables
                        bool blnCheckRowsAffected = false;
                        string strSQLCommand = string.Empty;
                        string strTransactionDescription = string.Empty;
                        int intRowsAffected = 0;

                        // Open connection for this row
                        m_sqlConn.Open();

                        // Create transaction, so if anything goes wrong we can rollback
                        SQLiteCommand sqlTransCommandBegin = new SQLiteCommand("BEGIN TRANSACTION;", m_sqlConn);
                        // Every statement from every selected action runs inside this one
                        // transaction, so they are committed together at END TRANSACTION or not at
                        // all.
                        sqlTransCommandBegin.ExecuteNonQuery();

                        foreach (XElement xAction in xNewActions)
                        {
                            IEnumerable<XElement> xTransactions = from elmTransaction in
                                                                      xAction.Elements(XML_ELEMENT_TEXT_TRANSACTION)
                                                                  select elmTransaction;

                            #region Process Transactions
                            // An action must contain at least one transaction element; an empty
                            // one fails the whole update.
                            if (xTransactions.Any())
                            {
                                foreach (XElement xElemTransaction in xTransactions)
                                {
                                    // Per-statement values are reset, so a missing attribute does
                                    // not inherit the previous element's value.
                                    blnCheckRowsAffected = false;
                                    intRowsAffected = 0;
                                    strSQLCommand = string.Empty;
                                    strTransactionDescription = string.Empty;

                                    if (xElemTransaction.Attribute(XML_ELEMENT_TEXT_ROWSAFFECTED) != null)
                                    {
                                        // When present, rowsAffected must be an integer. Otherwise
                                        // Int32.Parse throws outside the SQL try block, and the
                                        // error reaches the XML processing catch.
                                        intRowsAffected =
                                            Int32.Parse(xElemTransaction.Attribute(XML_ELEMENT_TEXT_ROWSAFFECTED).Value);
                                        blnCheckRowsAffected = true;
                                    }

                                    if (xElemTransaction.Attribute(XML_ELEMENT_TEXT_DESC) != null)
                                        strTransactionDescription = xElemTransaction.Attribute(XML_ELEMENT_TEXT_DESC).Value;

                                    // The element text is run as it stands, as a single command.
                                    strSQLCommand = xElemTransaction.Value;

                                    #region Execute SQL Command
                                    try
                                    {
                                        Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                            string.Format("Executing SQL command ({0}): {1}", strTransactionDescription,
                                                          strSQLCommand));

                                        SQLiteCommand sqlComm = new SQLiteCommand(strSQLCommand, m_sqlConn);

                                        int intRowsAffectedCurrent = sqlComm.ExecuteNonQuery();

                                        // A row-count mismatch only records a warning: the
                                        // statement's changes are kept, later statements still run
                                        // and the transaction is still committed. Example:
                                        // rowsAffected='1' on an UPDATE touching 3 rows logs
                                        // 'expected 1, got 3', and the result is
                                        // SUCCEEDED_WITH_WARNINGS unless something fails later.
                                        if (blnCheckRowsAffected && intRowsAffected != intRowsAffectedCurrent)
                                        {
                                            Logging.WriteLogEntry(Logging.enumItemSeverity.WARNING,
                                                string.Format(
                                                "WARNING: Something went wrong, expected {0}, got {1}", intRowsAffected, intRowsAffectedCurrent));
                                            strUpdateInfo = string.Format(
                                                "WARNING: Something went wrong, expected {0}, got {1}", intRowsAffected, intRowsAffectedCurrent);
                                            objResult = UpdateResult.SUCCEEDED_WITH_WARNINGS;
                                        }

                                        Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                            string.Format("Number of rows affected: {0}",intRowsAffectedCurrent));
                                    }
                                    catch (Exception er)
                                    {
                                        Logging.WriteLogEntry(er);
                                        Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                                            "Failed SQL execution");
                                        strUpdateInfo = "Failed SQL execution";
                                        objResult = UpdateResult.FAILED;

                                        // The rollback undoes every statement run so far in this
                                        // call, including those of earlier actions.
                                        try
                                        {
                                            Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                                "Attempting rollback");

                                            // Attempt rollback on error
                                            SQLiteCommand sqlTransCommandRoll = new SQLiteCommand("ROLLBACK;",m_sqlConn);
                                            sqlTransCommandRoll.ExecuteNonQuery();

                                            Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                                "Rollback completed");
                                        }
                                        catch
                                        {
                                            Logging.WriteLogEntry(er);
                                            Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                                                "Failed to rollback");
                                        }

                                        // Break out if we run into a problem, so we start at the next row/version next time
                                        break;
                                    }
                                    #endregion
                                }

                                // Carries the failure out of the action loop, so no later action
                                // runs and the commit below is skipped.
                                if (objResult == UpdateResult.FAILED) break;
                            }
                            else
                            {
                                // No ROLLBACK runs on this path; the transaction begun above is
                                // not ended, so nothing from this call is committed.
                                objResult = UpdateResult.FAILED;
                                Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                                    UPDATE_INFO_NO_TRANSACTIONS_FOUND);
                                strUpdateInfo = UPDATE_INFO_NO_TRANSACTIONS_FOUND;    
                                break;
                            }
                            #endregion
                        }

                        // Attempt commit
                        if (objResult != UpdateResult.FAILED)
                        {
                            Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                "Attempting commit");

                            try
                            {
                                // END TRANSACTION is SQLite's synonym for COMMIT.
                                SQLiteCommand sqlTransCommandEnd = new SQLiteCommand("END TRANSACTION;", m_sqlConn);
                                sqlTransCommandEnd.ExecuteNonQuery();
                                Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                    "Commited changes to datbase");
                            }
                            catch (Exception er)
                            {
                                Logging.WriteLogEntry(er);
                                Logging.WriteLogEntry(Logging.enumItemSeverity.ACTION,
                                    "Failed to commit");
                                // A failed commit is reported as a failure, since the changes
                                // are not stored once the connection closes.
                                strUpdateInfo = "Failed to commit";
                                objResult = UpdateResult.FAILED;
                            }
                        }
                    }
                    else
                    {
                        // No action lies in the version range, which includes the case of a
                        // database already above the target.
                        objResult = UpdateResult.FAILED;
                        Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                            UPDATE_INFO_NO_TRANSACTIONS_FOUND);
                        strUpdateInfo = UPDATE_INFO_NO_ACTIONS_FOUND;    
                    }
                    #endregion
                }
                catch (Exception er)
                {
                    // Catches errors from the XML query and attributes, as well as failures to
                    // open the connection or begin the transaction.
                    Logging.WriteLogEntry(er);
                    Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                        "Failed to process XML");
                    strUpdateInfo = "Failed to process XML";
                    objResult = UpdateResult.FAILED;
                }
                finally
                {
                    // Closes the connection whatever happened above; the outer finally repeats
                    // this for paths that leave before the inner try.
                    if (m_sqlConn != null) m_sqlConn.Close();
                }
            }
            catch (Exception er)
            {
                // Reached when the stored version cannot be turned into a Version, for example an
                // empty or non-numeric DatabaseVersion.
                Logging.WriteLogEntry(er);
                Logging.WriteLogEntry(Logging.enumItemSeverity.ERROR,
                    "Failed to parse version number");
                strUpdateInfo = "Failed to parse version number";
                objResult = UpdateResult.FAILED;    
            }
            finally
            {
                if (m_sqlConn != null) m_sqlConn.Close();
            }

            return objResult;
        }
        #endregion
    }
}
