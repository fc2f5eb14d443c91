/*
 * Imports connections from a CSV file and keeps connection folders in the store in step with an
 * external source: CSV rows, a directory search under an OU, or virtual machines grouped by host.
 * CSV import runs as two BackgroundWorker passes that share one CSVImportParameter.
 * backgroundWorkerReadCsv_DoWork reads and checks the rows into ImportList, and
 * bgCreateFromCSV_DoWork creates the folder paths and hands each folder's connections to
 * SyncConnectionFolder. SyncADFolder and SyncVMWareFolder turn their source into dictionaries
 * keyed by external id or name and pass them to SyncSubFolders and SyncConnectionFolder. Those two
 * methods delete or mark items the source no longer has, update items that changed, add new ones,
 * and wrap each store call in OpenConnection/CloseConnection. The static m_GlobalIndex counts
 * connections for progress reports and is reset at the start of bgCreateFromCSV_DoWork.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using Microsoft.Jet.OLEDB;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;
using prileno.CommonLib.Provider.Directory;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vSIT2;
using prileno.vVE;
using prileno.vVE.vVM;

namespace prileno.vRDCommonLib.Helper
{
    /// <summary>
    /// Its instance methods are DoWork handlers for the two CSV import passes, and its static
    /// methods do the folder and connection sync for every source kind.
    /// </summary>
    public class FolderSyncHelper
    {

        #region Constants, Enums

        /// <summary>
        /// Upper length for one error kind's list of line numbers. Once the list is this long,
        /// further numbers are replaced by a single "..., " marker.
        /// </summary>
        private const int maxCharsInErrorLine = 280;
        /// <summary>
        /// The numeric value of each member is used as an index into the text list from
        /// FillErrorTextArray and into the per-kind accumulator. The ten members before Count must
        /// keep the same order as the ten resource strings, and Count (10) equals the number of
        /// slots.
        /// </summary>
        public enum CSVImportError { TooManyField, InvalidConnName, InvalidServerName, InvalidMAC, InvalidMgmt, InvalidProtocol, InvalidPort, InvalidFolder, NoExtApp, Unknown, Count }
        #endregion

        #region Sub Classes

        /// <summary>
        /// Carries input and output between the caller and the CSV workers. The same instance goes
        /// in through e.Argument and comes back through e.Result.
        /// </summary>
        public class CSVImportParameter
        {
            /// <summary>
            /// UI culture applied to the worker thread, so resource texts come out in the caller's
            /// language.
            /// </summary>
            public CultureInfo Culture;
            /// <summary>
            /// Path of the user's CSV file. It is copied and never read in place.
            /// </summary>
            public string                                                Filename;
            public bool                                                  ErrorReadingFile;
            /// <summary>
            /// Worker used for progress reports and cancellation checks. bgCreateFromCSV_DoWork
            /// reads CancellationPending on it without a null check, so it must be set for that
            /// pass.
            /// </summary>
            public BackgroundWorker                                      bgCSV;
            /// <summary>
            /// Filled by the read pass with the accepted rows and consumed by the create pass.
            /// </summary>
            public List<ConnectionImportParams>                          ImportList;
            /// <summary>
            /// Root folder for the import. New folder paths are created below it, and rows with no
            /// usable folder land directly in it.
            /// </summary>
            public int                                                   StartFolderId = -1;
            /// <summary>
            /// Starts true and is set false on an exception, a cancellation or a failed sync.
            /// </summary>
            public bool                                                  Succeeded = true;
            public int                                                   FirstCreatedItemId = -1;
            /// <summary>
            /// Set by the read pass only when at least one row failed a check.
            /// </summary>
            public string                                                ErrorLine = string.Empty;
            /// <summary>
            /// Only Field and DeleteOption are taken from here. They are copied onto each target
            /// folder before its connections are synced.
            /// </summary>
            public FolderSyncParams                                      SyncParams;
            /// <summary>
            /// Template every imported connection is built from. CSV fields that are not empty
            /// override its values.
            /// </summary>
            public ConnectionParams                                      SourceParams;
        }

        /// <summary>
        /// Value object used as a dictionary value during directory sync. For computers it carries
        /// the display name, server name and description. For child OUs and containers, ObjectSid
        /// holds the GUID digits and Prefix holds the naming prefix used to rebuild the child's
        /// distinguished name.
        /// </summary>
        public class ADImportParameter
        {
            /// <summary>
            /// Decimal digits of the object's SID or GUID bytes, joined with no separator.
            /// </summary>
            public string ObjectSid;
            public string Name;
            public string ComputerName;
            public string Description;
            /// <summary>
            /// "OU=" or "CN=". Only set for child containers and empty for computers.
            /// </summary>
            public string Prefix;
        }

        /// <summary>
        /// User-state payload passed through ReportProgress. Index is 0 for folders and the running
        /// m_GlobalIndex for connections.
        /// </summary>
        public class ImportStatusItem
        {
            public vCCAPI.ObjectTypes ObjectType;
            public string             Name;
            public int                Index;
        }

        /// <summary>
        /// Groups one host with its virtual machines. SyncVMWareFolder keys these structures by
        /// HostIdentifier, and Machines is keyed by the VM's Identifier.
        /// </summary>
        public class VMHostStructure
        {
            public VEHost Host;
            public Dictionary<string, VirtualMachine> Machines;
        }
        #endregion
        
        #region Private Functions

        /// <summary>
        /// Builds a fresh list on each call. Its order matches CSVImportError, so (int)error picks
        /// the right text. The read pass keeps this list apart from the accumulator that
        /// AddImportErrorItem fills.
        /// </summary>
        private List<string> FillErrorTextArray()
        {
            List<string> csvImportErrorItems = new List<string>();
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_TooManyField_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidConnName_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidServerName_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidMAC_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidMgmt_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidProtocol_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidPort_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_InvalidFolder_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_NoExtApp_Text);
            csvImportErrorItems.Add(Properties.Resources.CSVImport_Error_Unknown_Text);
            return csvImportErrorItems;
        }

        /// <summary>
        /// Matching ignores case through ToLower, so "RDP", "Rdp" and "rdp" all give RDP. Empty or
        /// unknown text gives Default, which the read pass counts as an invalid protocol. A null
        /// argument throws, because ToLower is called on it.
        /// </summary>
        public static ConnectionProtocol ConnectionProtocolFromString(string sProtocol)
        {
            switch (sProtocol.ToLower())
            {
                case "rdp":
                    return ConnectionProtocol.RDP;
                case "ica":
                    return ConnectionProtocol.ICA;
                case "vnc":
                    return ConnectionProtocol.VNC;
                case "ssh":
                    return ConnectionProtocol.SSH;
                case "telnet":
                    return ConnectionProtocol.Telnet;
                case "http":
                    return ConnectionProtocol.HTTP;
                case "extapp":
                    return ConnectionProtocol.ExtApp;
                default:
                    return ConnectionProtocol.Default;
            }
        }

        private void AddImportErrorItem(CSVImportError importError, int nLineNum, List<string> csvImportErrorItems)
        {
            if (csvImportErrorItems[(int)importError].Length < maxCharsInErrorLine)
                csvImportErrorItems[(int)importError] += nLineNum + ", ";
            else if (!csvImportErrorItems[(int) (importError)].EndsWith("..., "))
            {
                csvImportErrorItems[(int)importError] += "..., ";
            }
        }

        /// <summary>
        /// First CSV pass. It writes a schema.ini describing eight text columns and copies the
        /// user's file to connections.csv in the user configuration folder. It then reads that copy
        /// through the Jet text driver, checks each row and collects the accepted rows in order.
        /// e.Result is always the same impParam, with Succeeded cleared when reading fails.
        /// </summary>
        public void backgroundWorkerReadCsv_DoWork(object sender, DoWorkEventArgs e)
        {
            CSVImportParameter impParam = (CSVImportParameter)e.Argument;
            // A worker thread does not take the caller's UI culture, so the culture is set before
            // FillErrorTextArray loads the resource texts.
            Thread.CurrentThread.CurrentUICulture = impParam.Culture;
            try
            {
                List<string> csvImportErrorItems = FillErrorTextArray();
                List<ConnectionImportParams> importList = new List<ConnectionImportParams>();
                bool isUnicode = false;
                string errorLine = string.Empty;
                // The Jet text driver treats a folder as the database and a file in it as a table.
                // schema.ini and connections.csv must therefore sit in the same folder, the one
                // given as Data Source.
                string path = GetXmlConfiguration.ConfigurationFolderUser;
                string scheamIniFilename = System.IO.Path.Combine(path, "schema.ini");
                string dbfile = System.IO.Path.Combine(path, "connections.csv");

                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);

                // The field separator comes from the user profile and defaults to ";".
                string dbDelimiter = ProfileData.GetValueAsString(ProfileKeys.CSVSeparator, ";");
                string thousandSeparator = ",";
                List<string> csvImportErrorItemRow = new List<string>();
                // The thousands symbol must differ from the field separator, so a comma separator
                // switches it to ";".
                if (dbDelimiter == ",")
                    thousandSeparator = ";";

                // Rewritten on each import. ColNameHeader=False makes the first line a data row.
                // Every column is declared Memo so values arrive as strings for the casts below.
                // Col8 "Extra" only receives a value when a row has a surplus field, which the
                // loop reports as TooManyField.
                using (StreamWriter sw = new StreamWriter(scheamIniFilename))
                    sw.Write(
                        "[connections.csv]\r\n" +";CharacterSet=Unicode\r\n"+
                        "Format=Delimited(" + dbDelimiter + ")\r\n"+
                        "CurrencyThousandSymbol=" + thousandSeparator + "\r\n" +
                        "DecimalSymbol=.\r\n" +
                        "ColNameHeader=False\r\n" +
                        "Col1=ConnectionName Memo\r\n" +
                        "Col2=ServerName Memo\r\n" +
                        "Col3=MACAddress Memo\r\n" +
                        "Col4=MgmtBoardUrl Memo\r\n" +
                        "Col5=Protocol Memo\r\n" +
                        "Col6=Port Memo\r\n" +
                        "Col7=Folder Memo\r\n" +
                        "Col8=Extra Memo\r\n"
                        );

                // Ten empty slots, one per error kind. An empty slot means that kind never
                // occurred.
                for (int i = 0; i < 10; i++)
                {
                    csvImportErrorItemRow.Add("");
                }

                try
                {
                    // Overwrites any earlier copy, so the driver always reads the current file
                    // under the fixed table name the schema names.
                    File.Copy(impParam.Filename, dbfile, true);

                    // Reading one line lets the StreamReader look at the byte order mark.
                    // CurrentEncoding then equals UTF-16 little-endian (Encoding.Unicode) when the
                    // file starts with that mark, and the result chooses the driver's
                    // CharacterSet.
                    using (StreamReader sr = new StreamReader(dbfile))
                    {
                        sr.ReadLine();
                        isUnicode = sr.CurrentEncoding.CodePage == Encoding.Unicode.CodePage;
                    }

                    using (OleDbConnection connection = new
                        OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + path +
                        ";Extended Properties=\"Text;CharacterSet=" + (isUnicode ? "Unicode" : "ANSI") + "\""))
                    using (OleDbCommand command = new OleDbCommand("SELECT * FROM [connections.csv]", connection))
                    {
                        connection.Open();

                        using (OleDbDataReader reader = command.ExecuteReader(CommandBehavior.SequentialAccess))
                        {
                            // lineNumber counts every row read, accepted or not, and the first row
                            // is 1 because there is no header. index counts only accepted rows.
                            int lineNumber = 0;
                            int index = 0;
                            while (reader.Read())
                            {
                                ConnectionImportParams currImport = new ConnectionImportParams();
                                if (reader["ConnectionName"] != DBNull.Value) currImport.ConnectionName = (string)reader["ConnectionName"];
                                if (reader["ServerName"] != DBNull.Value) currImport.ServerName = (string)reader["ServerName"];
                                // The MAC is stored uppercase with hyphens and colons removed, so
                                // "00-1a-2b-3c-4d-5e" becomes "001A2B3C4D5E" before the hex check.
                                if (reader["MACAddress"] != DBNull.Value) currImport.MACAddress = ((string)reader["MACAddress"]).ToUpper().Replace("-","").Replace(":","");
                                if (reader["MgmtBoardUrl"] != DBNull.Value) currImport.MgmtBoardUrl = (string)reader["MgmtBoardUrl"];
                                if (reader["Protocol"] != DBNull.Value) currImport.Protocol = (string)reader["Protocol"];
                                if (reader["Port"] != DBNull.Value) currImport.Port = (string)reader["Port"];
                                if (reader["Folder"] != DBNull.Value) currImport.Folder = (string)reader["Folder"];

                                lineNumber++;
                                bool error = false;

                                // Each check runs independently, so one row can add its number to
                                // several error kinds. The shared error flag only decides whether
                                // the row is accepted.
                                if (reader["Extra"] != DBNull.Value) { AddImportErrorItem(CSVImportError.TooManyField, lineNumber, csvImportErrorItemRow); error = true; }

                                // A connection name must be non-empty and at most 255 characters.
                                if (currImport.ConnectionName == "" || currImport.ConnectionName.Length > 255) { AddImportErrorItem(CSVImportError.InvalidConnName, lineNumber, csvImportErrorItemRow); error = true; }

                                // A server name may be empty, but it must be at most 255
                                // characters and contain no space.
                                if (currImport.ServerName.Length > 255 || currImport.ServerName.IndexOfAny(new[] { ' ' }) != -1) { AddImportErrorItem(CSVImportError.InvalidServerName, lineNumber, csvImportErrorItemRow); error = true; }

                                // Here hasError being true means the MAC is acceptable: empty, or
                                // exactly 12 characters that are all 0-9 or A-F. "001A2B3C4D5E"
                                // passes, an 11-character value fails, and "00GG2B3C4D5E" fails on
                                // the G.
                                bool hasError = currImport.MACAddress.Length == 0 || currImport.MACAddress.Length == 12;
                                foreach (char c in currImport.MACAddress)
                                {
                                    hasError = hasError && (c >= '0' && c <= '9' || c >= 'A' && c <= 'F');
                                }
                                if (!hasError) { AddImportErrorItem(CSVImportError.InvalidMAC, lineNumber, csvImportErrorItemRow); error = true; }
                                
                                // ExtApp is a known protocol but is rejected for CSV import with
                                // its own error kind.
                                if (ConnectionProtocolFromString(currImport.Protocol) == ConnectionProtocol.ExtApp) { AddImportErrorItem(CSVImportError.NoExtApp, lineNumber, csvImportErrorItemRow); error = true; }
                                
                                // Empty text already maps to Default through the switch, so both
                                // tests send an empty or unknown protocol to InvalidProtocol.
                                if (currImport.Protocol == "" || ConnectionProtocolFromString(currImport.Protocol) == ConnectionProtocol.Default) { AddImportErrorItem(CSVImportError.InvalidProtocol, lineNumber, csvImportErrorItemRow); error = true; }

                                int port = 0;
                                // An empty port is allowed. Otherwise the port must parse as an
                                // integer from 0 to 65535, so "3389" passes while "70000" and
                                // "abc" fail.
                                if (currImport.Port != "")
                                {
                                    if (!Int32.TryParse(currImport.Port, out port) || port < 0 || port > 65535) { AddImportErrorItem(CSVImportError.InvalidPort, lineNumber, csvImportErrorItemRow); error = true; }
                                }

                                if (!error)
                                {
                                    // The folder path is checked only for rows that passed every
                                    // other check. The path is split on backslashes, and each part
                                    // must be non-empty and at most 255 characters. "A\B" passes,
                                    // while "A\\B" or a leading or trailing backslash gives an
                                    // empty part and InvalidFolder.
                                    if (currImport.Folder != "")
                                    {
                                        string[] parts = currImport.Folder.Split(new[] { '\\' });
                                        foreach (string part in parts)
                                        {
                                            if (part == "" || part.Length > 255)
                                            {
                                                AddImportErrorItem(CSVImportError.InvalidFolder, lineNumber, csvImportErrorItemRow);
                                                error = true; break;
                                            }
                                        }
                                    }
                                    // A folder error drops the row here. Rows that failed earlier
                                    // checks skip the whole block.
                                    if (error)
                                        continue;
                                    // Each accepted row is reported with percentage 1 and the row
                                    // itself as user state.
                                    if (impParam.bgCSV != null && impParam.bgCSV.WorkerReportsProgress)
                                        impParam.bgCSV.ReportProgress(1, currImport);

                                    // Index records the row's position in importList.
                                    currImport.Index = index;
                                    importList.Add(currImport);
                                    index++;
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageHandler.ShowMessage("Error reading data from csv file", MessageTypes.Error, ex, true, true);
                    impParam.Succeeded = false;
                }

                // File.Copy keeps the source's attributes, so a read-only original would make the
                // copy read-only too. The attributes are reset so the delete can proceed. If the
                // copy was never made, this call throws and the outer catch handles it.
                File.SetAttributes(dbfile, FileAttributes.Normal);
                File.Delete(dbfile);

                // For each slot that was used, adds the kind's text and its numbers without the
                // trailing ", ". A slot "3, 7, " yields "3, 7", and a capped slot ending in "...,
                // " yields "...".
                for (int i = 0; i < 10; i++)
                {
                    if (csvImportErrorItemRow[i] != "")
                    {
                        errorLine += csvImportErrorItems[i] + " " + csvImportErrorItemRow[i].Remove(csvImportErrorItemRow[i].Length-2) + "\r\n";
                    }
                }
                if (!string.IsNullOrEmpty(errorLine))
                {
                    // For a file detected as UTF-16 a single fixed message replaces the per-line
                    // list.
                    if (isUnicode)
                        impParam.ErrorLine = Properties.Resources.MessageBox_AddServersFromCSV_UnicodeError;
                    else
                        impParam.ErrorLine = Properties.Resources.MessageBox_AddServersFromCSVLines_Error + "\r\n" + errorLine;
                }

                // Set even after a read failure, so the caller gets whatever rows were accepted.
                impParam.ImportList = importList;
                e.Result = impParam;

                csvImportErrorItemRow = null;
            }
            catch (Exception)
            {
                // Failures outside the read block, such as creating the folder, writing schema.ini
                // or deleting the copy, end here. ImportList is not assigned on this path.
                impParam.Succeeded = false;
                e.Result = impParam;
            }
        }

        /// <summary>
        /// A null or empty port leaves the connection unchanged. Otherwise the port goes to the
        /// params of the given protocol. HTTP, ExtApp, Default and any other value fall through to
        /// the RDP params.
        /// </summary>
        private static void SetPortOfConnection(string port, ConnectionProtocol protocol, ConnectionParams connParams)
        {
            if (!string.IsNullOrEmpty(port))
            {
                switch (protocol)
                {
                    case ConnectionProtocol.RDP:
                        connParams.RDPParams.Port = port;
                        break;
                    case ConnectionProtocol.ICA:
                        connParams.ICAParams.Port = port;
                        break;
                    case ConnectionProtocol.VNC:
                        connParams.VNCParams.Port = port;
                        break;
                    case ConnectionProtocol.SSH:
                        connParams.SSHParams.Port = port;
                        break;
                    case ConnectionProtocol.Telnet:
                        connParams.TelnetParams.Port = port;
                        break;
                    default:
                        connParams.RDPParams.Port = port;
                        break;
                }
            }
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Second CSV pass, in three steps. It creates every missing folder on the rows' folder
        /// paths below StartFolderId, then groups the new connections by target folder id, then
        /// syncs each group into its folder through SyncConnectionFolder. It expects ImportList
        /// from the read pass and a non-null bgCSV, and it always returns impParam through e.Result
        /// in the finally block.
        /// </summary>
        public void bgCreateFromCSV_DoWork(object sender, DoWorkEventArgs e)
        {
            CSVImportParameter impParam = (CSVImportParameter)e.Argument;
            Thread.CurrentThread.CurrentUICulture = impParam.Culture;
            // The static counter is reset so the connection progress indexes of this run start at
            // 1.
            m_GlobalIndex = 0;
            try
            {
                // Maps relative paths such as "A" and "A\B" to folder ids, prefilled with the
                // folders that already exist below StartFolderId.
                Hashtable foldersPaths= new Hashtable();
                GetFoldersPaths(impParam.StartFolderId, "",foldersPaths);

                // One store connection is held for the whole folder-creation loop and closed
                // either on cancellation or after the loop.
                StoreManager.StoreProvider.OpenConnection();

                bool cancelled = false;
                foreach (ConnectionImportParams importParams in impParam.ImportList)
                {
                    if (impParam.bgCSV.CancellationPending)
                    {
                        StoreManager.StoreProvider.CloseConnection();
                        impParam.Succeeded = false;
                        cancelled = true;
                        break;
                    }
                    if (!string.IsNullOrEmpty(importParams.Folder))
                    {
                        string[] parts = importParams.Folder.Split(new[] { '\\' });
                        string currentPath = "";

                        // directParentId walks down the path. Each part either reuses the id of an
                        // existing folder or creates the folder under the current parent and
                        // continues from the new id.
                        int directParentId = impParam.StartFolderId;
                        foreach (string part in parts)
                        {
                            // currentPath grows as "A", then "A\B", because a backslash is
                            // appended after each part. This matches the key format
                            // GetFoldersPaths produces.
                            currentPath = currentPath + part;
                            if(!foldersPaths.ContainsKey(currentPath))
                            {
                                FolderParams currentFolder = new FolderParams();
                                currentFolder.Name = part;
                                currentFolder.LastUpdate = DateTime.Now;
                                // Here LastUpdateBy is the user's full name in lower case.
                                // SyncSubFolders and SyncConnectionFolder store it unchanged.
                                currentFolder.LastUpdateBy = vCCUser.GetUserIdentity().FullName.ToLower();

                                // AddNewFolder returns the new folder's id, which becomes the
                                // parent for the next part of the path.
                                directParentId = StoreManager.StoreProvider.AddNewFolder(directParentId, currentFolder);
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(currentFolder.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop,
                                            ChangeLogActions.Add, "ChangeLogActions.SyncAction.Create", currentFolder.Name);

                                // Recording the new path means later rows that share the prefix
                                // reuse this folder instead of creating a second one.
                                foldersPaths.Add(currentPath, directParentId);

                                //audit new folder
                                ImportStatusItem statusItem = new ImportStatusItem();
                                statusItem.ObjectType = vCCAPI.ObjectTypes.Folder;
                                // Folder progress items always carry index 0.
                                statusItem.Index = 0;
                                statusItem.Name = currentFolder.Name;
                                if (impParam.bgCSV != null && impParam.bgCSV.WorkerReportsProgress)
                                    impParam.bgCSV.ReportProgress(1, statusItem);
                            }
                            else
                            {
                                if(foldersPaths.ContainsKey(currentPath))
                                {
                                    // The Hashtable stores ids as boxed objects, so the id is
                                    // converted back to an int before the next level.
                                    directParentId = Convert.ToInt32(foldersPaths[currentPath]);
                                }
                            }
                            currentPath = currentPath + "\\";
                        }
                    }

                }
                StoreManager.StoreProvider.CloseConnection();

                // Grouping lets each target folder be synced once with its complete set of
                // imported connections.
                Dictionary<int, List<ConnectionParams>> connListByFolder = new Dictionary<int, List<ConnectionParams>>();
                int firstCreatedItemId = -1;

                foreach (ConnectionImportParams importParams in impParam.ImportList)
                {
                    // Each connection is built from the SourceParams template, and each non-empty
                    // CSV field below overrides one template value.
                    ConnectionParams newConn = new ConnectionParams(impParam.SourceParams);
                    if (!string.IsNullOrEmpty(importParams.ConnectionName))
                        newConn.GeneralParams.ConnectionName = importParams.ConnectionName;

                    if (!string.IsNullOrEmpty(importParams.ServerName))
                        newConn.GeneralParams.ServerName = importParams.ServerName;

                    if (!string.IsNullOrEmpty(importParams.MACAddress))
                        newConn.GeneralParams.MACAddress = importParams.MACAddress;

                    if (!string.IsNullOrEmpty(importParams.MgmtBoardUrl))
                        newConn.GeneralParams.MgmtBoardUrl = importParams.MgmtBoardUrl;

                    if (!string.IsNullOrEmpty(importParams.Protocol))
                        newConn.GeneralParams.DefaultProtocol = ConnectionProtocolFromString(importParams.Protocol);

                    // The port is written to the params of whichever default protocol the
                    // connection ends up with.
                    SetPortOfConnection(importParams.Port, newConn.GeneralParams.DefaultProtocol, newConn);
                    // Convert.ToInt32 throws FormatException on an empty string. That exception is
                    // swallowed, so Port keeps its earlier value. A null string gives 0.
                    try
                    {
                        newConn.Port = Convert.ToInt32(importParams.Port);
                    }
                    catch(Exception){}
                    
                    newConn.LastUpdate = DateTime.Now;
                    newConn.LastUpdateBy = ConfigDb.CurrentUserName;

                    // Rows with no folder, or whose path is not in the map, are placed directly in
                    // StartFolderId. The lookup uses the raw Folder text, which has the same form
                    // as the keys built above.
                    int parentId = impParam.StartFolderId;
                    if (!string.IsNullOrEmpty(importParams.Folder))
                    {
                        object folderId = foldersPaths[importParams.Folder];
                        if (folderId != null)
                        {
                            parentId = (int)folderId;
                        }
                    }

                    if (!connListByFolder.ContainsKey(parentId))
                    {
                        connListByFolder.Add(parentId, new List<ConnectionParams>());
                    }
                    
                    connListByFolder[parentId].Add(newConn);
                }

                // For each target folder it checks for cancellation, loads the folder and
                // overrides its in-memory Field and DeleteOption with the import's settings. It
                // then syncs the folder's connections, and those two settings decide matching and
                // removal.
                foreach (int parentId in connListByFolder.Keys)
                {
                    if (impParam.bgCSV.CancellationPending)
                    {
                        impParam.Succeeded = false;
                        cancelled = true;
                        break;
                    }
                    StoreManager.StoreProvider.OpenConnection();
                    FolderParams parentFolder = StoreManager.StoreProvider.GetFolder(parentId);
                    parentFolder.SyncParams.Field = impParam.SyncParams.Field;
                    parentFolder.SyncParams.DeleteOption = impParam.SyncParams.DeleteOption;
                    StoreManager.StoreProvider.CloseConnection();

                    // Keyed by connection name. When two rows in one folder share a name, only the
                    // first is kept.
                    Dictionary<string, object> ConnList = new Dictionary<string, object>();
                    foreach (ConnectionParams conn in connListByFolder[parentId])
                    {
                        if (!ConnList.ContainsKey(conn.GeneralParams.ConnectionName))
                        {
                            ConnList.Add(conn.GeneralParams.ConnectionName, conn);
                        }
                    }
                    
                    // A false result means SyncConnectionFolder saw a cancellation, so no further
                    // folders are processed.
                    if (!SyncConnectionFolder(parentFolder, ConnList, impParam.bgCSV))
                    {
                        impParam.Succeeded = false;
                        cancelled = true;
                        break;
                    }
                }
                impParam.FirstCreatedItemId = firstCreatedItemId;
                // Only a cancellation clears Succeeded on the normal path. Exceptions clear it in
                // the catch below.
                impParam.Succeeded = !cancelled;
            }
            catch (Exception)
            {
                impParam.Succeeded = false;
            }
            finally
            {
                e.Result = impParam;

            }
        }

        /// <summary>
        /// Connects to the server named in the folder's SyncParams.Source with the decrypted
        /// credentials. It reads all virtual machines, groups them by host, and syncs one subfolder
        /// per host holding that host's machines as connections. It returns false after a message
        /// when no machine list comes back, and true otherwise.
        /// </summary>
        public static bool SyncVMWareFolder(FolderParams folderParams, CredentialsParams creds)
        {
            VirtualEnvironment virtualEnvironment;

            virtualEnvironment = new VirtualEnvironment();
            virtualEnvironment.DisplayName = folderParams.Name;
            virtualEnvironment.Password = vSecureIT2.GetClearTextPassword(creds.Password);
            virtualEnvironment.ServerAddress = folderParams.SyncParams.Source;
            if (!string.IsNullOrEmpty(creds.Domain))
                virtualEnvironment.Username = creds.Domain + "\\" + creds.UserName;
            else
                virtualEnvironment.Username = creds.UserName;

            ESXEnvironment vmContainer = new ESXEnvironment(virtualEnvironment);

            Dictionary<string, VirtualMachine> vmList = vmContainer.GetVirtualMachines();

            if (vmList == null)
            {
                MessageHandler.ShowMessage(Properties.Resources.NoValidEsxServer, MessageTypes.Information);
                return false;
            }

            Dictionary<string, VMHostStructure> hosts = new Dictionary<string, VMHostStructure>();

            foreach (VirtualMachine vm in vmList.Values)
            {
                VMHostStructure hostStruct;

                // The first machine seen for a host creates that host's structure, and later
                // machines reuse it.
                if (!hosts.ContainsKey(vm.VMHost.HostIdentifier))
                {
                    hostStruct = new VMHostStructure();
                    hostStruct.Host = vm.VMHost;
                    hostStruct.Machines = new Dictionary<string, VirtualMachine>();
                    hosts.Add(vm.VMHost.HostIdentifier, hostStruct);
                }
                else
                {
                    hostStruct = hosts[vm.VMHost.HostIdentifier];
                }

                // Dictionary.Add throws if two machines on one host share an Identifier.
                hostStruct.Machines.Add(vm.Identifier, vm);
            }

            SyncVMFolder(folderParams, hosts);

            return true;
        }

        /// <summary>
        /// Walks the connection folder tree depth first below parentItemId and records each
        /// folder's id under its backslash-joined path relative to the start. A child "A" with its
        /// own child "B" gives keys "A" and "A\B". Folders without a name are skipped together with
        /// their subtrees. Hashtable.Add throws when a path repeats, such as two sibling folders
        /// with the same name. Each level opens and closes its own store connection.
        /// </summary>
        public static void GetFoldersPaths(int parentItemId, string parentPath, Hashtable foldersPaths)
        {
            StoreManager.StoreProvider.OpenConnection();
            List<FolderParams> subFolders = StoreManager.StoreProvider.GetSubFolders(parentItemId, FolderTypes.ConnectionFolder);
            StoreManager.StoreProvider.CloseConnection();
            
            string toAdd;

            foreach (FolderParams currFolder in subFolders)
            {
                if (!string.IsNullOrEmpty(currFolder.Name))
                {
                    toAdd = parentPath + currFolder.Name;
                    foldersPaths.Add(toAdd,currFolder.Id);

                    GetFoldersPaths(currFolder.Id, toAdd + "\\", foldersPaths);
                }
            }
        }

        /// <summary>
        /// Builds host identifier to host name pairs. SyncSubFolders turns each pair into a
        /// subfolder, and the non-null hosts argument makes it fill each subfolder with that host's
        /// machines.
        /// </summary>
        static void SyncVMFolder(FolderParams folderParams, Dictionary<string, VMHostStructure> hosts)
        {
            Dictionary<string, object> sourceFolders = new Dictionary<string, object>();

            foreach (VMHostStructure host in hosts.Values)
            {
                sourceFolders.Add(host.Host.HostIdentifier, host.Host.Name);
            }

            SyncSubFolders(folderParams, sourceFolders, hosts);
        }

        /// <summary>
        /// Syncs in two phases. First, computer objects directly under the OU in SyncParams.Source
        /// become connections of this folder. Then, when FolderStructure is set, child OUs and
        /// containers become subfolders, and SyncSubFolders calls back into this method for each of
        /// them. A directory error shows a message and returns false. An OU listed in Excludes
        /// yields empty sets, so no connection sync happens for it.
        /// </summary>
        public static bool SyncADFolder(FolderParams folderParams)
        {
            Dictionary<string, object>        sourceFolders   = new Dictionary<string, object>();

            //at first sync all computer objects of the current folder
            try
            {
                if (!OUInExcludes(folderParams.SyncParams.Source, folderParams.SyncParams.Excludes))
                {
                    //at first convert the given AD OU to a valid FQDN for the domain access
                    string[] parts = folderParams.SyncParams.Source.Split(',');

                    string FQDN = string.Empty;
                    foreach (string part in parts)
                    {
                        if (part.StartsWith("DC="))
                        {
                            string fq = part.Replace("DC=", string.Empty);
                            FQDN += fq + ".";
                        }
                    }
                    if (FQDN.EndsWith(".")) FQDN = FQDN.Substring(0, FQDN.Length - 1);

                    //now get a directory provider and search all computers of the current folder objects
                    DirProvider dirProvider = null;
                    // A positive CredId loads stored credentials and passes the decrypted password
                    // to the provider. Otherwise the provider is created with the domain name
                    // only.
                    if (folderParams.SyncParams.CredId > 0)
                    {
                        StoreManager.StoreProvider.OpenConnection();
                        CredentialsParams credsParams = StoreManager.StoreProvider.GetCredentials(folderParams.SyncParams.CredId);
                        StoreManager.StoreProvider.CloseConnection();
                        
                        dirProvider = GetDirProvider.GetProvider(FQDN, credsParams.UserName, vSecureIT2.GetClearTextPassword(credsParams.Password));
                    }
                    else
                        dirProvider = GetDirProvider.GetProvider(FQDN);

                    //now start with the search
                    //searchFilter with:
                    //- check weather the search object is of type computer (class=computer)
                    int result = dirProvider.SearchDirObject("objectCategory=computer",
                                                                folderParams.SyncParams.Source,
                                                                DirSearchType.OneLevel,
                                                                new[] { "Name", "dNSHostName", "objectSid", "Description" },
                                                                true);

                    if (result > 0)
                    {
                        do
                        {
                            byte[] byteSid = dirProvider.GetByteArrayForSearchObject("objectSid");
                            string ObjectSid = string.Empty;

                            // The SID bytes are written as decimal numbers with no separator, so
                            // bytes 1, 5, 0 give "150". The result serves as the connection's
                            // external id.
                            foreach (byte b in byteSid)
                            {
                                ObjectSid += b.ToString();
                            }

                            ADImportParameter importparams = new ADImportParameter();

                            importparams.Description = dirProvider.GetStringForSearchObject("Description");
                            // NameMapping sets the display name and the server name. Name uses the
                            // Name attribute for both, NameFQDN uses Name for display and
                            // dNSHostName for the server, and FQDNFQDN uses dNSHostName for both.
                            // Any other value leaves both null.
                            if (folderParams.SyncParams.NameMapping == FolderADSyncNameMapping.Name)
                            {
                                importparams.Name = dirProvider.GetStringForSearchObject("Name");
                                importparams.ComputerName = importparams.Name;
                            }
                            else if (folderParams.SyncParams.NameMapping == FolderADSyncNameMapping.NameFQDN)
                            {
                                importparams.Name = dirProvider.GetStringForSearchObject("Name");
                                importparams.ComputerName = dirProvider.GetStringForSearchObject("dNSHostName");
                            }
                            else if (folderParams.SyncParams.NameMapping == FolderADSyncNameMapping.FQDNFQDN)
                            {
                                importparams.Name = dirProvider.GetStringForSearchObject("dNSHostName");
                                importparams.ComputerName = importparams.Name;
                            }

                            importparams.ObjectSid = ObjectSid;
                            // Keyed by the SID digits when matching on objectSid, and by name
                            // otherwise. A duplicate key makes Dictionary.Add throw, which the
                            // catch below turns into a false result.
                            if (folderParams.SyncParams.Field == FolderADSyncField.objectSid.ToString())
                                sourceFolders.Add(ObjectSid, importparams);
                            else
                                sourceFolders.Add(importparams.Name, importparams);
                        } while (dirProvider.SetNextSearchObject());
                    }
                }
            }
            catch (Exception ex)
            {
                MessageHandler.ShowMessage(Properties.Resources.SyncErrorReadingFromAD, MessageTypes.Error, ex, true);
                return false;
            }
            // Connections are synced only when at least one computer was found, so an empty or
            // excluded OU leaves the existing connections as they are.
            if (sourceFolders.Count > 0)
                SyncConnectionFolder(folderParams, sourceFolders);
 
            //secondly sync all sub folders of a folder
            if (folderParams.SyncParams.FolderStructure)
            {
                Dictionary<string, object> folders = new Dictionary<string, object>();
                try
                {
                    if (!OUInExcludes(folderParams.SyncParams.Source, folderParams.SyncParams.Excludes))
                    {
                        //at first convert the given AD OU to a valid FQDN for the domain access
                        string[] parts = folderParams.SyncParams.Source.Split(',');

                        string FQDN = string.Empty;
                        foreach (string part in parts)
                        {
                            if (part.StartsWith("DC="))
                            {
                                string fq = part.Replace("DC=", string.Empty);
                                FQDN += fq + ".";
                            }
                        }
                        if (FQDN.EndsWith(".")) FQDN = FQDN.Substring(0, FQDN.Length - 1);

                        //now get a directory provider and search all computers of the current folder objects
                        DirProvider dirProvider = null;
                        if (folderParams.SyncParams.CredId > 0)
                        {
                            StoreManager.StoreProvider.OpenConnection();
                            CredentialsParams credsParams = StoreManager.StoreProvider.GetCredentials(folderParams.SyncParams.CredId);
                            StoreManager.StoreProvider.CloseConnection();
                            // Missing stored credentials raise an exception, which the catch below
                            // reports before returning false.
                            if (credsParams == null)
                                throw new Exception(Properties.Resources.SyncErrorReadingCreds);

                            dirProvider = GetDirProvider.GetProvider(FQDN, credsParams.UserName, vSecureIT2.GetClearTextPassword(credsParams.Password));
                        }
                        else
                            dirProvider = GetDirProvider.GetProvider(FQDN);

                        int result = dirProvider.SearchDirObject("(|(objectClass=organizationalUnit)(objectClass=Container)(objectClass=builtInDomain))",
                                                                    folderParams.SyncParams.Source,
                                                                    DirSearchType.OneLevel,
                                                                    new[] { "Name", "objectGuid", "Description", "objectClass" },
                                                                    true);

                        if (result > 0)
                        {
                            do
                            {
                                byte[] byteGuid = dirProvider.GetByteArrayForSearchObject("objectGuid");
                                string ObjectGuid = string.Empty;
                                
                                foreach (byte b in byteGuid)
                                {
                                    ObjectGuid += b.ToString();
                                }
                                // objectClass values are compared in upper case. An organizational
                                // unit gets "OU=" and every other class gets "CN=", which is
                                // needed to rebuild the child's distinguished name.
                                StringCollection strColl = dirProvider.GetStringCollectionForSearchObject("objectClass");
                                StringCollection objClasses = CommonLib.Helper.Helper.StringCollectionToUpper(strColl);
                                ADImportParameter importparams = new ADImportParameter();

                                if (objClasses.Contains("ORGANIZATIONALUNIT"))
                                {
                                    importparams.Prefix = "OU=";
                                }
                                else if (objClasses.Contains("CONTAINER"))
                                {
                                    importparams.Prefix = "CN=";
                                }
                                else
                                {
                                    importparams.Prefix = "CN=";
                                }

                                importparams.Description = dirProvider.GetStringForSearchObject("Description");
                                importparams.Name = dirProvider.GetStringForSearchObject("Name");
                                // For containers the GUID digits take the ObjectSid slot and act
                                // as the folder's external id.
                                importparams.ObjectSid = ObjectGuid;
                                
                                // The child's distinguished name is built as prefix plus name with
                                // commas escaped, then a comma and the parent's source. An
                                // excluded child stays out of the set, so any existing folder for
                                // it counts as missing in SyncSubFolders.
                                if (!(OUInExcludes(importparams.Prefix+dirProvider.GetStringForSearchObject("Name").Replace(",", "\\,")+","+folderParams.SyncParams.Source,folderParams.SyncParams.Excludes)))
                                    if (folderParams.SyncParams.Field == FolderADSyncField.objectSid.ToString())
                                        folders.Add(ObjectGuid, importparams);
                                    else
                                        folders.Add(importparams.Name, importparams);
                            } while (dirProvider.SetNextSearchObject());
                        }

                    }
                }
                catch (Exception ex)
                {
                    MessageHandler.ShowMessage(Properties.Resources.SyncErrorReadingFromAD, MessageTypes.Error, ex, true);
                    return false;
                }
                // A null host map makes SyncSubFolders recurse into SyncADFolder for each child
                // folder. The call also runs when no child was found, and then every existing
                // subfolder counts as missing.
                SyncSubFolders(folderParams, folders, null);
            }

            return true;
        }

        /// <summary>
        /// Excludes is a "||"-separated list of distinguished names with empty entries dropped. A
        /// match needs the whole name to be equal, case-sensitively, so "OU=A,DC=x||OU=B,DC=x"
        /// excludes exactly those two OUs.
        /// </summary>
        private static bool OUInExcludes(string ou, string excludes)
        {
            string[] strExcludes = excludes.Split(new[] {"||"}, StringSplitOptions.RemoveEmptyEntries);
            foreach (string s in strExcludes)
            {
                if (s == ou)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Makes the subfolders of folderParams match sourceFolders. It first deletes or marks
        /// existing subfolders whose key is absent from the source. Then, for each source key, it
        /// finds or creates the subfolder and gives a clone of it the parent's sync settings.
        /// Finally it recurses into directory sync, or fills the folder with a host's machines when
        /// vmHosts is given. Folders match on ExternalIdent when Field is objectSid or moID, and on
        /// Name when Field is Name.
        /// </summary>
        public static void SyncSubFolders(FolderParams folderParams, Dictionary<string, object> sourceFolders, Dictionary<string, VMHostStructure> vmHosts)
        {
            List<FolderParams> destFolders = StoreManager.GetSubFoldersSorted(folderParams.Id, FolderTypes.ConnectionFolder);

            foreach (FolderParams destFolder in destFolders)
            {
                bool delete = false;

                if (folderParams.SyncParams.Field == FolderADSyncField.objectSid.ToString() || folderParams.SyncParams.Field == FolderVMSyncField.moID.ToString())
                {
                    if (!sourceFolders.ContainsKey(destFolder.ExternalIdent))
                        delete = true;
                }
                else if (folderParams.SyncParams.Field == FolderADSyncField.Name.ToString())
                {
                    if (!sourceFolders.ContainsKey(destFolder.Name))
                        delete = true;
                }

                if (delete)
                {
                    // DeleteItems removes the folder. ShowIcon only sets extended image 3, marked
                    // as Deleted, and logs an update. Any other option leaves the folder
                    // untouched.
                    if (folderParams.SyncParams.DeleteOption == FolderSyncDeleteOptions.DeleteItems)
                    {
                        StoreManager.StoreProvider.OpenConnection();
                        StoreManager.StoreProvider.DeleteFolder(destFolder.Id);
                        StoreManager.StoreProvider.CloseConnection();
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(destFolder.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Delete, "ChangeLogActions.SyncAction.Delete", destFolder.Name);
                    }
                    else if(folderParams.SyncParams.DeleteOption == FolderSyncDeleteOptions.ShowIcon)
                    {
                        StoreManager.SetExtendedImageId(destFolder.Id,3);  //Deleted
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(destFolder.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Update, "ChangeLogActions.SyncAction.Update", destFolder.Name);
                    }
                }
            }

            foreach (string externalId in sourceFolders.Keys)
            {
                string name = string.Empty;
                string description = string.Empty;
                string prefix = string.Empty;
                // A source value is either a plain host name from VM sync or an ADImportParameter
                // from directory sync, which also brings a description and a prefix.
                if (sourceFolders[externalId] is string)
                {
                    name = sourceFolders[externalId].ToString();
                }
                else if (sourceFolders[externalId] is ADImportParameter)
                {
                    name = ((ADImportParameter)sourceFolders[externalId]).Name;
                    description = ((ADImportParameter)sourceFolders[externalId]).Description;
                    prefix = ((ADImportParameter)sourceFolders[externalId]).Prefix;
                }

                bool exists = false;
                FolderParams copiedFolderParams = null;

                foreach (FolderParams folderLoop in destFolders)
                {
                    if (folderParams.SyncParams.Field == FolderADSyncField.objectSid.ToString() || folderParams.SyncParams.Field == FolderVMSyncField.moID.ToString())
                    {
                        if (externalId == folderLoop.ExternalIdent)
                        {
                            exists = true;

                            // Only with id matching are name and description changes written back
                            // to an existing folder.
                            if (name != folderLoop.Name || description != folderLoop.Description)
                            {
                                folderLoop.Name = name;
                                folderLoop.Description = description;
                                StoreManager.StoreProvider.OpenConnection();
                                StoreManager.StoreProvider.SetFolder(folderLoop.Id, folderLoop);
                                StoreManager.StoreProvider.CloseConnection();
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(folderLoop.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Update, "ChangeLogActions.SyncAction.Update", folderLoop.Name);
                            }
                            // The clone, not the listed folder, receives the inherited sync
                            // settings below.
                            copiedFolderParams = (FolderParams)folderLoop.Clone();
                            break;
                        }
                    }
                    else
                    {
                        if (folderParams.SyncParams.Field == FolderADSyncField.Name.ToString() && name == folderLoop.Name)
                        {
                            exists = true;
                            copiedFolderParams = (FolderParams)folderLoop.Clone();
                            break;
                        }
                    }
                }

                if (!exists)
                {
                    FolderParams newFolderParams = new FolderParams();
                    newFolderParams.ParentId = folderParams.Id;
                    newFolderParams.LastUpdate = DateTime.Now;
                    newFolderParams.LastUpdateBy = vCCUser.GetUserIdentity().FullName;
                    newFolderParams.Name = name;
                    // The source key becomes the new folder's external id, which id matching uses
                    // on later runs.
                    newFolderParams.ExternalIdent = externalId;

                    StoreManager.StoreProvider.OpenConnection();
                    newFolderParams.Id = StoreManager.StoreProvider.AddNewFolder(folderParams.Id, newFolderParams);
                    StoreManager.StoreProvider.CloseConnection();
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(folderParams.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Add, "ChangeLogActions.SyncAction.Create", folderParams.Name);

                    copiedFolderParams = (FolderParams)newFolderParams.Clone();
                }

                // The child takes over every sync setting of the parent except Source, which the
                // directory branch below sets per child.
                if (copiedFolderParams != null)
                {
                    copiedFolderParams.SyncParams.CredId = folderParams.SyncParams.CredId;
                    copiedFolderParams.SyncParams.DeleteOption = folderParams.SyncParams.DeleteOption;
                    copiedFolderParams.SyncParams.Field = folderParams.SyncParams.Field;
                    copiedFolderParams.SyncParams.FolderStructure = folderParams.SyncParams.FolderStructure;
                    copiedFolderParams.SyncParams.Method = folderParams.SyncParams.Method;
                    copiedFolderParams.SyncParams.Excludes = folderParams.SyncParams.Excludes;
                    copiedFolderParams.SyncParams.Type = folderParams.SyncParams.Type;
                    copiedFolderParams.SyncParams.NameMapping = folderParams.SyncParams.NameMapping;
                }

                if(vmHosts == null)
                {
                    if (copiedFolderParams != null)
                    {
                        // The child's source is its own distinguished name, e.g. prefix "OU=",
                        // name "Web" and parent "OU=Srv,DC=ab" give "OU=Web,OU=Srv,DC=ab". The
                        // boolean result of the recursive call is not used.
                        copiedFolderParams.SyncParams.Source = prefix + copiedFolderParams.Name.Replace(",", "\\,") + "," + folderParams.SyncParams.Source;

                        SyncADFolder(copiedFolderParams);
                    }
                }
                else
                {
                    // In VM mode the key is a host identifier, and that host's machines, keyed by
                    // their Identifier, become the connections of the host folder.
                    Dictionary<string, object> vms = new Dictionary<string, object>();
                    foreach (VirtualMachine vm in vmHosts[externalId].Machines.Values)
                    {
                        vms.Add(vm.Identifier, vm);
                    }
                    SyncConnectionFolder(copiedFolderParams, vms);
                }
            }
        }

        /// <summary>
        /// Variant without a worker. It never reports progress or cancels, and its result is
        /// discarded.
        /// </summary>
        public static void SyncConnectionFolder(FolderParams folderParams, Dictionary<string, object> sourceConnections)
        {
            SyncConnectionFolder(folderParams, sourceConnections, null);
        }

        /// <summary>
        /// Makes the connections of folderParams match sourceConnections. It deletes or marks
        /// connections the source lacks, updates matched ones when id matching finds changed names,
        /// and adds the rest. Matching uses ExternalIdent for objectSid or moID, and ConnectionName
        /// for Name or the CSV ConnectionName field. It returns false as soon as a cancellation is
        /// seen, which is checked per existing connection, per source key and per comparison, and
        /// true otherwise.
        /// </summary>
        public static bool SyncConnectionFolder(FolderParams folderParams, Dictionary<string, object> sourceConnections, BackgroundWorker bg)
        {
            List<ConnectionParams> destConns = StoreManager.GetSubConnectionsSorted(folderParams.Id,true);

            foreach (ConnectionParams destConn in destConns)
            {
                if (bg != null && bg.CancellationPending)
                {
                    return false;
                }
                bool delete = false;

                if (folderParams.SyncParams.Field == FolderADSyncField.objectSid.ToString() ||  folderParams.SyncParams.Field == FolderVMSyncField.moID.ToString())
                {
                    if (!sourceConnections.ContainsKey(destConn.GeneralParams.ExternalIdent))
                        delete = true;
                }
                else if (folderParams.SyncParams.Field == FolderADSyncField.Name.ToString())
                {
                    if (!sourceConnections.ContainsKey(destConn.GeneralParams.ConnectionName))
                        delete = true;
                }
                else if (folderParams.SyncParams.Field == FolderCSVSyncField.ConnectionName.ToString())
                {
                    if (!sourceConnections.ContainsKey(destConn.GeneralParams.ConnectionName))
                        delete = true;
                }

                if (delete)
                {
                    if (folderParams.SyncParams.DeleteOption == FolderSyncDeleteOptions.DeleteItems)
                    {
                        StoreManager.StoreProvider.OpenConnection();
                        StoreManager.StoreProvider.DeleteConnection(destConn.Id);
                        StoreManager.StoreProvider.CloseConnection();
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(destConn.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Delete, "ChangeLogActions.SyncAction.Delete", destConn.GeneralParams.ConnectionName);
                    }
                    else if (folderParams.SyncParams.DeleteOption == FolderSyncDeleteOptions.ShowIcon)
                    {
                        StoreManager.SetExtendedImageId(destConn.Id, 3);  // Deleted
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(destConn.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Update, "ChangeLogActions.SyncAction.Update", destConn.GeneralParams.ConnectionName);
                    }
                }
            }

            foreach (string externalId in sourceConnections.Keys)
            {
                ConnectionParams newConn = null;

                if (bg != null && bg.CancellationPending)
                {
                    return false;
                }

                // The static counter keeps running across calls and folders, so one CSV import
                // numbers its connections continuously.
                m_GlobalIndex++;

                string connName = string.Empty;
                string srvName = string.Empty;
                string description = string.Empty;

                // A source value may be a plain name used for both names, a VirtualMachine, an
                // ADImportParameter, or a CSV-built ConnectionParams. An ADImportParameter
                // supplies Name for matching, ComputerName as server and Description. A CSV-built
                // ConnectionParams is added as-is when no match exists.
                if (sourceConnections[externalId] is string)
                {
                    connName = (string)sourceConnections[externalId];
                    srvName = connName;
                }
                else if (sourceConnections[externalId] is VirtualMachine)
                {
                    connName = ((VirtualMachine) sourceConnections[externalId]).Name;
                    srvName = connName;
                }
                else if (sourceConnections[externalId] is ADImportParameter)
                {
                    connName = ((ADImportParameter)sourceConnections[externalId]).Name;  //Use Name for Mapping!!
                    srvName = ((ADImportParameter)sourceConnections[externalId]).ComputerName;
                    description = ((ADImportParameter)sourceConnections[externalId]).Description;
                }
                else if (sourceConnections[externalId] is ConnectionParams)
                {
                    newConn = (ConnectionParams)sourceConnections[externalId];
                    connName = newConn.GeneralParams.ConnectionName;
                    srvName = connName;
                }

                if (bg != null && bg.WorkerReportsProgress)
                {
                    ImportStatusItem statusItem = new ImportStatusItem();
                    statusItem.ObjectType = vCCAPI.ObjectTypes.Connection;
                    statusItem.Index = m_GlobalIndex;
                    statusItem.Name = connName;
                    bg.ReportProgress(1, statusItem);
                }
                bool exists = false;

                foreach (ConnectionParams conn in destConns)
                {
                    if (bg != null && bg.CancellationPending)
                    {
                        return false;
                    }
                    if (folderParams.SyncParams.Field == FolderADSyncField.objectSid.ToString()  ||  folderParams.SyncParams.Field == FolderVMSyncField.moID.ToString())
                    {
                        if (externalId == conn.GeneralParams.ExternalIdent)
                        {
                            exists = true;

                            // An update happens only under id matching and only when the
                            // connection or server name differs. VM- or CSV-specific fields are
                            // refreshed at the same time. Under name matching an existing
                            // connection is left unchanged.
                            if (connName != conn.GeneralParams.ConnectionName || srvName != conn.GeneralParams.ServerName)
                            {
                                conn.GeneralParams.ServerName = srvName;
                                conn.GeneralParams.ConnectionName = connName;
                                
                                if(sourceConnections[externalId] is VirtualMachine)
                                    SetConnectionByVirtualMachine(conn, ((VirtualMachine)sourceConnections[externalId]));
                                if (sourceConnections[externalId] is ConnectionParams)
                                    SetConnectionByCSVParams(conn, (ConnectionParams)sourceConnections[externalId]);

                                StoreManager.StoreProvider.OpenConnection();
                                StoreManager.StoreProvider.SetConnection(conn.Id, conn);
                                StoreManager.StoreProvider.CloseConnection();
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(conn.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Update, "ChangeLogActions.SyncAction.Update", conn.GeneralParams.ConnectionName);
                            }
                            break;
                        }
                    }
                    else
                    {
                        if (folderParams.SyncParams.Field == FolderADSyncField.Name.ToString() || folderParams.SyncParams.Field == FolderCSVSyncField.ConnectionName.ToString())
                        {
                            if (connName == conn.GeneralParams.ConnectionName)
                            {
                                exists = true;
                                break;
                            }
                        }
                    }
                }

                if (!exists)
                {
                    // newConn is already set only for CSV sources, so the imported object with all
                    // its fields is stored. Other sources get a new connection holding just the
                    // names and description.
                    if (newConn == null)
                    {
                        newConn = new ConnectionParams();
                        newConn.GeneralParams.ServerName = srvName;
                        newConn.GeneralParams.ConnectionName = connName;
                        newConn.GeneralParams.Description = description;
                    }

                    newConn.LastUpdate = DateTime.Now;
                    newConn.LastUpdateBy = vCCUser.GetUserIdentity().FullName;
                    // The source key is stored as external id: the SID digits or name for
                    // directory sources, the machine Identifier for VMs, and the connection name
                    // for CSV.
                    newConn.GeneralParams.ExternalIdent = externalId;

                    if(sourceConnections[externalId] is VirtualMachine)
                        SetConnectionByVirtualMachine(newConn, ((VirtualMachine) sourceConnections[externalId]));

                    StoreManager.StoreProvider.OpenConnection();
                    StoreManager.StoreProvider.AddNewConnection(folderParams.Id, newConn);
                    StoreManager.StoreProvider.CloseConnection();
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(folderParams.Id, TopicTypes.Connection, ModuleTypes.RemoteDesktop, ChangeLogActions.Add, "ChangeLogActions.SyncAction.Create", folderParams.Name);
                }
            }

            return true;
        }

        /// <summary>
        /// Sets the server name to the machine name first. If the machine has at least one adapter,
        /// the first adapter the enumeration yields supplies the MAC, and its IPv4 address replaces
        /// the server name.
        /// </summary>
        private static void SetConnectionByVirtualMachine(ConnectionParams connection, VirtualMachine vmMachine)
        {
            connection.GeneralParams.ServerName = vmMachine.Name;

            if (vmMachine.NetworkAdapter != null && vmMachine.NetworkAdapter.Count > 0)
            {
                foreach (WinCommonLib.Networking.NetworkAdapter networkAdpapter in vmMachine.NetworkAdapter.Values)
                {
                    connection.GeneralParams.MACAddress = networkAdpapter.MACAddress;

                    connection.GeneralParams.ServerName = networkAdpapter.IP_v4;
                    break;
                }
            }
        }

        /// <summary>
        /// Copies MAC address, default protocol and port from the CSV-built connection. The port is
        /// written as text to the params of that protocol through SetPortOfConnection.
        /// </summary>
        private static void SetConnectionByCSVParams(ConnectionParams connection, ConnectionParams csvParams)
        {
            connection.GeneralParams.MACAddress = csvParams.GeneralParams.MACAddress;
            connection.GeneralParams.DefaultProtocol = csvParams.GeneralParams.DefaultProtocol;

            FolderSyncHelper.SetPortOfConnection(csvParams.Port.ToString(), csvParams.GeneralParams.DefaultProtocol, connection);
        }
        #endregion


        /// <summary>
        /// Shared by all instances and threads. It is incremented once per source connection, and
        /// ImportStatusItem.Index is taken from it.
        /// </summary>
        private static int m_GlobalIndex;

        public BackgroundWorker bgCSVImport;

    }
}
