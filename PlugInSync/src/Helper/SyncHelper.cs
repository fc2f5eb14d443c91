/*
 * Builds lists of SyncParameter objects from a delimited text file or from Active Directory, then
 * passes them to CommonSyncHelper.SyncSubObjects to reconcile them with the items below a start
 * item. SyncCsv and SyncAD check their source and build the list through
 * CreateCsvSourceStructureList or one of the two CreateADSourceStructureList methods. Each runs
 * the sync inside a DataAccessor transaction, stamps LastSync on its properties object and stores
 * that object back as XML under the start item. The AD builders turn the DC= parts of a
 * distinguished name into a dotted domain string to get a DirProvider, with stored credentials
 * when a credentials id is set. OUInExcludes filters distinguished names against a '||'-separated
 * exclude list.
 */
using System;
using System.Collections.Generic;
using PlugInSync.DataObjects;
using System.IO;
using System.Windows.Forms;
using CloudAdminCommon.Helper;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using static CloudAdminAPI.BaseIds;
using PlugInSync.Properties;
using CloudAdminCommon.DataObjects;
using CloudAdminAPI.DataObjects;
using CloudAdminCommon.Config;
using System.Collections.Specialized;
using CloudAdminAPI.Access;
using CloudAdminCommon;
using CommonHelper.Helper;
using System.ComponentModel;
using CommonHelper.Directory;
using prileno.vSIT2;


namespace PlugInSync.Helper
{
    /// <summary>
    /// Every member is static and the class keeps no fields, so calls share no state of their own;
    /// they meet only in the data layer reached through DataAccessor and in the lists passed
    /// between them by ref.
    /// </summary>
    public class SyncHelper
    {
        /// <summary>
        /// method to sync csv to network tree
        /// </summary>
        public static bool SyncCsv(IWin32Window owner, Guid startItemId, CsvProperties props)
        { return SyncCsv(owner, startItemId, props, null); }
        
        /// <summary>
        /// Returns false without syncing when the source file is missing or the list cannot be
        /// built, and also when the worker asks to cancel. In that last case the transaction is
        /// closed with false and LastSync is not touched. Only a completed run closes the
        /// transaction with true and persists the updated properties.
        /// </summary>
        public static bool SyncCsv(IWin32Window owner, Guid startItemId, CsvProperties props, BackgroundWorker bgw)
        {
            // The file check comes first so that a missing path is reported as an information
            // message, not as a read error from the list builder.
            if (!File.Exists(props.SourceFile))
            {
                MessagesAccessor.Messages.AddMessage(owner, CloudAdminAPI.Access.MessageTypes.Information, Resources.FileNotSpecified);
                return false;
            }

            // Both variables are filled by reference. The builder adds connections, and nested
            // folders when a folder column is used, to cl. It sets a flag in cols for each
            // recognised header, and cols is then passed to the sync together with the list.
            List<SyncParameter> cl = new List<SyncParameter>();
            SyncColumns cols = new SyncColumns();
            if (!CreateCsvSourceStructureList(props, ref cl, ref cols, bgw))
                return false;

            SyncOptions so = new SyncOptions();
            so.DeleteOption = props.DeleteOption;
            // CSV sync sets SyncExternalId to false explicitly; the AD path further down leaves it
            // at whatever SyncOptions defaults to.
            so.SyncExternalId = false;
            so.ImportOnly = props.ImportOnly;
            so.MessageImport = props.MessageImport;
            // The start item is loaded before the transaction starts, and it is the parent under
            // which SyncSubObjects reconciles the list.
            IBaseItem bi = DataAccessor.BaseItemGet(startItemId);

            DataAccessor.StartTransaction();
            // orgFolderList starts as null and is handed over by reference; nothing in this method
            // reads it after the call.
            Dictionary<Guid, string> orgFolderList = null;
            CommonSyncHelper.SyncSubObjects(owner, bi, cl, so, cols, bgw, ref orgFolderList);
            // Cancellation is checked only once SyncSubObjects has returned. A cancel request
            // therefore affects the whole run: the transaction is closed with false as a unit, not
            // part-way through the list.
            if (bgw != null && bgw.CancellationPending)
            {
                DataAccessor.EndTransaction(false);
                return false;
            }
            DataAccessor.EndTransaction(true);
            // LastSync is set in UTC after the transaction ends with true. The whole props object,
            // including this timestamp, is then serialized to XML and stored under the start item
            // with the CSV sync property id. It is the caller's object that is changed here.
            props.LastSync = DateTime.UtcNow;
            DataAccessor.PropertiesSet(new PropertiesItemData()
            {
                ItemId = startItemId,
                PropertiesId = NodeRolePropertyIds.Sync_Folder_Csv,              
                XmlData = SerializerFunctions.GetXmlStringForObject(typeof(CsvProperties), props)
            });
            return true;
        }

        /// <summary>
        /// Unlike the CSV path this runs without a BackgroundWorker and shows a wait cursor
        /// instead. Any exception inside the try is reported as an AD read error, the transaction
        /// is ended with false, and false is returned.
        /// </summary>
        public static bool SyncAD(IWin32Window owner, Guid startItemId, ActiveDirectoryProperties props)
        {
            // An empty OU setting is rejected before any directory access. For group sync the same
            // field may hold several distinguished names, one per line.
            if (string.IsNullOrEmpty(props.OU))
            {
                MessagesAccessor.Messages.AddMessage(owner, CloudAdminAPI.Access.MessageTypes.Information, Resources.OUNotSpecified);
                return false;
            }

            try
            {
                Cursor.Current = Cursors.WaitCursor;
                List<SyncParameter> pl = new List<SyncParameter>();
                // SyncType picks the builder. For a value that is neither OU nor Group, pl stays
                // empty and the sync still runs with an empty list.
                if (props.SyncType == PlugInSync.DataObjects.ActiveDirectoryProperties.ADSyncType.OU)
                {
                    // The builders report their own errors and return false. Returning here still
                    // passes through the finally block, so the cursor is reset.
                    if (!CreateADSourceStructureList_OU(props, ref pl))
                        return false;
                }
                else if (props.SyncType == PlugInSync.DataObjects.ActiveDirectoryProperties.ADSyncType.Group)
                {
                    if (!CreateADSourceStructureList_Groups(props, ref pl))
                        return false;
                }

                SyncOptions so = new SyncOptions();
                so.DeleteOption = props.DeleteOption;
                so.ImportOnly = props.ImportOnly;


                IBaseItem bi = DataAccessor.BaseItemGet(startItemId);
                DataAccessor.StartTransaction();
                Dictionary<Guid, string> orgFolderList = null;
                // This overload takes no BackgroundWorker. The column set comes from
                // SyncColumns.GetADSyncColumns rather than from file headers as in the CSV path.
                CommonSyncHelper.SyncSubObjects(owner, bi, pl, so, SyncColumns.GetADSyncColumns(), ref orgFolderList);
                DataAccessor.EndTransaction(true);
                props.LastSync = DateTime.UtcNow;
                DataAccessor.PropertiesSet(new PropertiesItemData()
                {

                    ItemId = startItemId,
                    PropertiesId = NodeRolePropertyIds.Sync_Folder_ActiveDirectory,
                    XmlData = SerializerFunctions.GetXmlStringForObject(typeof(ActiveDirectoryProperties), props)
                });
                // In silent mode the desktop tree is not refreshed; otherwise the start item's
                // children are redrawn to show the synced result.
                if (!ConfigDataAccessor.RunInSilentMode)
                    DesktopAccessor.DesktopInterface.RefreshNodeChilds(bi);
            }
            catch (Exception ex)
            {
                // The exception object is passed along with the resource text so the message can
                // carry its details.
                MessagesAccessor.Messages.AddMessage(owner, CloudAdminAPI.Access.MessageTypes.Error, Resources.SyncErrorReadingFromAD, ex);
                DataAccessor.EndTransaction(false);
                return false;
            }
            finally
            {
                // The finally block resets the cursor on every exit path, including the early
                // returns from the builders.
                Cursor.Current = Cursors.Default;
            }
            return true;
        }

        #region "Helper functions"

        /// <summary>
        /// method to create a list of sync objects based on csv file
        /// </summary>
        public static bool CreateCsvSourceStructureList(CsvProperties props, ref List<SyncParameter> syncList, ref SyncColumns syncColumns, BackgroundWorker bgw)
        {
            // Reads the first line as the header and records the position of each known column.
            // Every later line is split on the same delimiter and turned into one connection,
            // placed either at the top of syncList or inside a folder path. Rows whose field count
            // differs from the header are skipped and listed in one information message. Any
            // exception is reported and makes the method return false. Items added before the
            // failure stay in syncList.
            try
            {
                // Callers may pass null here; a fresh SyncColumns is then created and handed back
                // through the ref parameter.
                if (syncColumns == null)
                    syncColumns = new SyncColumns();

                Dictionary<string, Guid> folderDict = new Dictionary<string, Guid>();


                // The whole file is read at once. A file with no lines returns true and leaves
                // syncList and the column flags unchanged.
                string[] lines = File.ReadAllLines(props.SourceFile);
                if (lines==null ||lines.GetLength(0) == 0)
                    return true;

                string headerLine = lines[0];

                // Splitting is a plain String.Split on one character. No quoting is recognised, so
                // every delimiter character starts a new field. For example, with ';' the line
                // a;"b;c" yields three fields.
                string[] csvHeaders = headerLine.Split(props.Delimiter);
                // The header field count is the reference against which each data row is checked
                // below.
                Int32 colCount = csvHeaders.GetLength(0);

                // A value of -1 means the column is absent, and each matching read below is
                // skipped for it. If a header appears twice, the later position overwrites the
                // earlier one.
                int colIndexName=-1;
                int colIndexDestination=-1;
                int colIndexPort=-1;
                int colIndexDescription=-1;
                int colIndexExternalId=-1;
                int colIndexImageId = -1;
                int colIndexProtocol = -1;
                int colIndexUrl = -1;
                int colIndexMACAddress = -1;
                int colIndexIpAddress = -1;
                int colIndexFolder = -1;


                Int32 col = 0;

                // Headers are compared case-insensitively with the invariant culture but are not
                // trimmed, so a header with a surrounding space matches none of the known names.
                foreach (string header in csvHeaders)
                {
                    // ConnectionId, FolderId, FolderDescription and FolderExternalId only set
                    // their flag in syncColumns. No index is kept for them, so their row values
                    // are never read into a connection.
                    if (header.Equals(CsvColumns.ConnectionId,StringComparison.InvariantCultureIgnoreCase))
                    {
                        syncColumns.ConnectionId = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexName = col;
                        syncColumns.ConnectionName = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionDestination, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexDestination = col;
                        syncColumns.ConnectionDestination = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionDescription, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexDescription = col;
                        syncColumns.ConnectionDescription = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionPort, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexPort = col;
                        syncColumns.ConnectionPort = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionProtocol, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexProtocol = col;
                        syncColumns.ConnectionProtocol = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionUrl, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexUrl = col;
                        syncColumns.ConnectionUrl = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionMACAddress, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexMACAddress = col;
                        syncColumns.ConnectionMACAddress = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionIpAddress, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexIpAddress = col;
                        syncColumns.ConnectionIpAddress = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionExternalId, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexExternalId = col;
                        syncColumns.ConnectionExternalId = true;
                    }
                    else if (header.Equals(CsvColumns.ConnectionImageId, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexImageId = col;
                        syncColumns.ConnectionImageId = true;
                    }
                    else if (header.Equals(CsvColumns.FolderId, StringComparison.InvariantCultureIgnoreCase))
                    {
                        syncColumns.FolderId = true;
                    }
                    else if (header.Equals(CsvColumns.FolderName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colIndexFolder = col;
                        syncColumns.FolderName = true;
                    }
                    else if (header.Equals(CsvColumns.FolderDescription, StringComparison.InvariantCultureIgnoreCase))
                    {
                        syncColumns.FolderDescription = true;
                    }
                    else if (header.Equals(CsvColumns.FolderExternalId, StringComparison.InvariantCultureIgnoreCase))
                    {
                        syncColumns.FolderExternalId = true;
                    }
                    // The position advances for every header, including unknown ones, so each
                    // stored index stays aligned with the fields of a split data row.
                    col++;
                }

                // The first line is the header and is skipped in the row loop by this flag.
                bool firstRun = true;
                List<int> malformedLines = new List<int>();
                int lineCount=0;

                foreach (string line in lines)
                {
                    if (firstRun)
                    {
                        firstRun = false;
                    }
                    else
                    {
                        // lineCount numbers data rows from 1, not counting the header, and is
                        // raised before the field-count check. The third physical line of the file
                        // is therefore reported as row 2.
                        lineCount++;
                        string[] csvLineItems = line.Split(props.Delimiter);
       
                        // For example, with header Name;Destination;Port (3 fields), the row
                        // pc1;host has 2 fields and is skipped. An empty line splits into one
                        // empty field, so it is reported as malformed unless the header has a
                        // single column.
                        if (csvLineItems.GetLength(0) != colCount)
                        {
                            malformedLines.Add(lineCount);
                            continue;
                        }

                        CsvConnection conn = new CsvConnection();
                        if (colIndexName > -1)
                            conn.Name=csvLineItems[colIndexName];
                        
                        if (colIndexDestination > -1)
                            conn.Destination=csvLineItems[colIndexDestination];

                        if (colIndexDescription > -1)
                            conn.Description = csvLineItems[colIndexDescription];

                        if (colIndexProtocol > -1)
                        {
                            try
                            {
                                // This Enum.Parse overload is case-sensitive. An unknown or empty
                                // value throws and falls back to None, while a numeric string is
                                // accepted as the underlying value.
                                conn.Protocol = (ConnectionProtocols)Enum.Parse(typeof(ConnectionProtocols), csvLineItems[colIndexProtocol]);
                            }
                            catch (Exception)
                            {
                                conn.Protocol = ConnectionProtocols.None;
                            }
                        }
                        if (colIndexUrl > -1)
                            conn.Url = csvLineItems[colIndexUrl];
                        if (colIndexMACAddress > -1)
                            conn.MACAddress = csvLineItems[colIndexMACAddress];
                        if (colIndexIpAddress > -1)
                            conn.IpAddress = csvLineItems[colIndexIpAddress];
                        if (colIndexExternalId > -1)
                            conn.ExternalId = csvLineItems[colIndexExternalId];
                        // Guid.TryParse writes Guid.Empty to conn.ImageId when the text is not a
                        // valid GUID, so a bad value silently clears the image id.
                        if (colIndexImageId > -1)
                            Guid.TryParse(csvLineItems[colIndexImageId], out conn.ImageId);
                        if (colIndexFolder > -1)
                            conn.Folder = csvLineItems[colIndexFolder];

                        if (colIndexPort > -1)
                        {
                            try
                            {
                                // A port that is not a valid Int32 is ignored, and conn.Port keeps
                                // whatever value it already had.
                                conn.Port = Convert.ToInt32(csvLineItems[colIndexPort]);
                            }
                            catch (Exception)
                            {
                            }
                        }

                        SyncParameter p = null;
                        // A non-empty folder value is resolved to its deepest folder, with any
                        // missing levels created. The connection is then added to that folder's
                        // Childs; without a folder it goes to the top level of syncList.
                        if (!string.IsNullOrEmpty(conn.Folder))
                        {
                            p = GetFolderObject(syncList, csvLineItems[colIndexFolder]);
                        }

                        if (p == null)
                            syncList.Add(GetConnectionObject(conn));
                        else
                            p.Childs.Add(GetConnectionObject(conn));
                    }
                }

                // All malformed rows are reported together in one information message, e.g. the
                // resource text followed by "2, 5". The method still returns true with the valid
                // rows.
                if (malformedLines.Count > 0)
                    MessagesAccessor.Messages.AddMessage(null, MessageTypes.Information, Resources.Error_CSV_Import + " " + string.Join(", ", malformedLines));

                
            }
            catch (Exception ex)
            {
                // File read errors and any other exception end here. The caller receives false,
                // but syncList may already hold rows added before the failure.
                MessagesAccessor.Messages.AddMessage(null, MessageTypes.Error, Resources.Error_CSV_Import, ex);
                return false;
            }
            return true;

        }

        /// <summary>
        /// Maps the parsed row onto a connection node: Destination becomes ComputerName, IpAddress
        /// becomes IPv4 and ExternalId becomes ExternalIdentifier. Childs is not set on connection
        /// nodes.
        /// </summary>
        private static SyncParameter GetConnectionObject(CsvConnection conn)
        {
            return new SyncParameter()
            {
                ComputerName = conn.Destination,
                Description = conn.Description,
                ExternalIdentifier = conn.ExternalId,
                ImageId = conn.ImageId,
                Name = conn.Name,
                NodeTypeId = NodeTypeIds.Connection,
                Protocol = conn.Protocol,
                Url = conn.Url,
                MACAddress = conn.MACAddress,
                IPv4 = conn.IpAddress,
                Port = conn.Port
            };
        }

        /// <summary>
        /// Resolves a backslash-separated path one level per call. It finds a folder node in the
        /// given list by exact, case-sensitive Name or appends a new one with an empty Childs list,
        /// then recurses into that folder's Childs with the rest of the path. Example: "Site\Rack1"
        /// finds or creates "Site" in syncList, then "Rack1" in Site.Childs, and returns "Rack1". A
        /// trailing backslash creates a last folder with an empty name.
        /// </summary>
        private static SyncParameter GetFolderObject(List<SyncParameter> syncList, string folderName)
        {
            string[] folders = folderName.Split(new char[] { '\\' });
            string firstName = folders[0];
            SyncParameter folder = syncList.Find(cp => (cp.Name == firstName) && (cp.NodeTypeId == NodeTypeIds.FolderConnections));
            if (folder == null)
            {
                folder = new SyncParameter();
                folder.NodeTypeId = NodeTypeIds.FolderConnections;
                folder.Name = firstName;
                folder.Childs = new List<SyncParameter>();
                syncList.Add(folder);
            }
            int currLength = folders.GetLength(0);
            // With a single segment left, the folder just found or created is the target.
            if (currLength == 1)
            { return folder; }
            else
            {
                // Drops the first segment together with its separator. For "Site\Rack1", 4 + 1 = 5
                // characters are removed, leaving "Rack1".
                folderName = folderName.Remove(0, firstName.Length + 1);
                return GetFolderObject(folder.Childs, folderName);
            }
        }

        private static Guid GetFolderIdForConnection(string folderName)
        {
            string[] folders = folderName.Split(new char[] { '\\' });

            if (folders != null)
            {
                foreach (string folder in folders)
                {
                }
            }
            return Guid.Empty;
        }

        /// <summary>
        /// create a source list of sync parameters based on active directory groups
        /// </summary>
        /// <param name="props">Parameters for AD-Sync</param>
        /// <param name="syncList">sync list for sync</param>
        public static bool CreateADSourceStructureList_Groups(ActiveDirectoryProperties props, ref List<SyncParameter> syncList)
        {
            // Treats each non-empty line of props.OU as the distinguished name of a group. Every
            // value of its member attribute is bound in turn and turned into one connection in
            // syncList. Errors are reported and give false; entries added before the error stay in
            // the list.
            try
            {
                string[] ous = props.OU.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string ou in ous)
                {
                    // The domain string is built from the DC= parts only. For
                    // "CN=Admins,OU=Groups,DC=corp,DC=example,DC=com" it becomes
                    // "corp.example.com". Parts are matched case-sensitively and untrimmed, so
                    // "dc=" or " DC=" parts are ignored.
                    string[] ouComponents = ou.Split(new char[] { ',' });
                    string adProviderString = string.Empty;
                    foreach (string ouComp in ouComponents)
                    {
                        if (ouComp.StartsWith("DC="))
                        {
                            string sComp = ouComp.Replace("DC=", string.Empty);
                            adProviderString += sComp + ".";
                        }
                    }
                    if (adProviderString.EndsWith("."))
                        adProviderString = adProviderString.Substring(0, adProviderString.Length - 1);

                    DirProvider dp = null;
                    // A non-empty CredentialsId loads stored credentials, and if none are found an
                    // exception is raised and reported by the catch below. An empty id gets a
                    // provider without an explicit user name and password.
                    if (!Guid.Empty.Equals(props.CredentialsId))
                    {
                        CredentialsParameter cp = StandardItemHelper.GetCredentials(props.CredentialsId);
                        if (cp == null)
                            throw new Exception(Resources.SyncErrorReadingCreds);
                        dp = GetDirProvider.GetProvider(adProviderString, cp.CredentialsProperties.Username, vSecureIT2.GetClearTextPassword(cp.CredentialsProperties.Password));
                    }
                    else
                    {
                        dp = GetDirProvider.GetProvider(adProviderString);
                    }


                    // A group distinguished name that cannot be bound is passed over without a
                    // message, and the next line is processed.
                    bool found = dp.SetDirObject(ou);
                    if (found)
                    {
                        StringCollection members = dp.GetStringCollectionForObject("member");
                        foreach (string member in members)
                        {

                            found = dp.SetDirObject(member);
                            Int32 uac = dp.GetInt32ForObject("userAccountControl");

                            // With SyncDeactivatedObjects off, a member whose userAccountControl
                            // has bit 0x0002 set is skipped.
                            if (!props.SyncDeactivatedObjects && ((uac & 0x0002) != 0))
                                continue;
                            // The SID bytes are written out as decimal numbers with no separator,
                            // for example bytes 1, 5, 0, 21 give "15021". A null value gives an
                            // empty string. The result becomes the connection's
                            // ExternalIdentifier.
                            byte[] b = dp.GetByteArrayForObject("objectSid");
                            string strBinaryGuid = string.Empty;
                            if (b != null)
                            {
                                foreach (byte data in b)
                                {
                                    strBinaryGuid += data.ToString();
                                }
                            }

                            SyncParameter sp = new SyncParameter();
                            sp.Description = dp.GetStringForObject("Description");

                            string adName = dp.GetStringForObject("Name");
                            string dnsName = dp.GetStringForObject("dNSHostName");


                            // NameMapping decides both the display Name and the ComputerName used
                            // for the connection. A value not listed in the switch leaves both
                            // unset.
                            switch (props.NameMapping)
                            {

                                case ActiveDirectoryProperties.SyncNameMapping.NameName:
                                    sp.Name = adName;
                                    sp.ComputerName = sp.Name;
                                    break;

                                // The mappings ending in FQDN take dNSHostName as ComputerName,
                                // and FQDNFQDN uses it for the display name as well.
                                case ActiveDirectoryProperties.SyncNameMapping.NameFQDN:
                                    sp.Name = adName;
                                    sp.ComputerName = dnsName;
                                    break;

                                // The description, when present, is appended in parentheses. For
                                // example, "PC01" with "Lab" gives "PC01 (Lab)". The host name
                                // is the plain name.
                                case ActiveDirectoryProperties.SyncNameMapping.NameDescName:
                                    sp.Name = adName;
                                    if (!string.IsNullOrEmpty(sp.Description))
                                        sp.Name += " (" + sp.Description + ")";
                                    sp.ComputerName = adName;
                                    break;

                                case ActiveDirectoryProperties.SyncNameMapping.NameDescFQDN:
                                    sp.Name = adName;
                                    if (!string.IsNullOrEmpty(sp.Description))
                                        sp.Name += " (" + sp.Description + ")";
                                    sp.ComputerName = dnsName;
                                    break;

                                case ActiveDirectoryProperties.SyncNameMapping.FQDNFQDN:
                                    sp.Name = dnsName;
                                    sp.ComputerName = sp.Name;
                                    break;

                            }

                            sp.ExternalIdentifier = strBinaryGuid;
                            sp.Protocol = props.Protocol;
                            sp.NodeTypeId = NodeTypeIds.Connection;

                            // syncList is a ref parameter, so a null list from the caller is
                            // replaced by a new one that the caller then sees.
                            if (syncList == null)
                                syncList = new List<SyncParameter>();

                            // Contains uses SyncParameter's equality. Whether a computer that is a
                            // member of several listed groups ends up once or several times
                            // depends on that equality.
                            if (!syncList.Contains(sp))
                                syncList.Add(sp);

                        }
                    }
                }


            }
            catch (Exception ex)
            {
                // Any directory or credential error ends the whole method, including the
                // processing of the remaining group lines.
                MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, Resources.SyncErrorReadingFromAD, ex);
                return false;
            }
            return true;
        }


        /// <summary>
        /// Walks the tree from props.OU. Each OU or container directly below it gets its own recursive
        /// call with a cloned props whose OU is the child path. After that, the computers of props.OU are
        /// added (with the structure only those of its own level). Excluded paths are skipped entirely.
        /// </summary>
        public static bool CreateADSourceStructureList_OU(ActiveDirectoryProperties props, ref List<SyncParameter> syncList)
        {
            try
            {
                // If props.OU itself is excluded, both phases are skipped and the method returns
                // true without adding anything.
                if (!OUInExcludes(props.OU, props.ExcludeOU))
                {
                    string[] ouComponents = props.OU.Split(new char[] { ',' });
                    string adProviderString = string.Empty;
                    foreach (string ouComp in ouComponents)
                    {
                        if (ouComp.StartsWith("DC="))
                        {
                            string sComp = ouComp.Replace("DC=", string.Empty);
                            adProviderString += sComp + ".";
                        }
                    }
                    if (adProviderString.EndsWith("."))
                        adProviderString = adProviderString.Substring(0, adProviderString.Length - 1);

                    DirProvider dp = null;
                    if (!Guid.Empty.Equals(props.CredentialsId))
                    {
                        CredentialsParameter cp = StandardItemHelper.GetCredentials(props.CredentialsId);
                        if (cp == null)
                            throw new Exception(Resources.SyncErrorReadingCreds);
                        dp = GetDirProvider.GetProvider(adProviderString, cp.CredentialsProperties.Username, vSecureIT2.GetClearTextPassword(cp.CredentialsProperties.Password));
                    }
                    else
                    {
                        dp = GetDirProvider.GetProvider(adProviderString);
                    }

                    // The one-level search returns the organizational units, containers and
                    // builtInDomain objects directly below props.OU. The do/while below assumes a
                    // current result exists whenever the count is positive.
                    Int32 foundOUs = dp.SearchDirObject("(|(objectClass=organizationalUnit)(objectClass=Container)(objectClass=builtInDomain))", props.OU, DirSearchType.OneLevel, new string[] { "Name", "objectGuid", "Description", "objectClass" }, true);
                    if (foundOUs > 0)
                    {
                        do
                        {
                            // The objectGuid bytes are joined as decimal numbers, as with SIDs, to
                            // form the folder's ExternalIdentifier.
                            byte[] b = dp.GetByteArrayForSearchObject("objectGuid");
                            string strBinaryObjectGuid = string.Empty;
                            foreach (byte data in b)
                            {
                                strBinaryObjectGuid += data.ToString();
                            }
                            // The objectClass values are upper-cased so that the Contains checks
                            // below do not depend on case.
                            StringCollection sc = CommonHelper.Helper.Helper.StringCollectionToUpper(dp.GetStringCollectionForSearchObject("objectClass"));

                            SyncParameter sp = new SyncParameter();

                            string sPrefixKey;
                            // Only organizational units get the "OU=" prefix; containers and
                            // everything else, such as builtInDomain, get "CN=".
                            if (sc.Contains("ORGANIZATIONALUNIT"))
                            {
                                sPrefixKey = "OU=";
                            }
                            else if (sc.Contains("CONTAINER"))
                            {
                                sPrefixKey = "CN=";
                            }
                            else
                            {
                                sPrefixKey = "CN=";
                            }

                            sp.Description = dp.GetStringForSearchObject("Description");
                            sp.Name = dp.GetStringForSearchObject("Name");
                            sp.NodeTypeId = NodeTypeIds.FolderConnections;
                            sp.ExternalIdentifier = strBinaryObjectGuid;
                            sp.NodeTypeId = NodeTypeIds.FolderConnections;

                            // Without IncludeStructure, child containers are not visited here at
                            // all. Phase two then uses a subtree search, so every computer below
                            // props.OU arrives flat in syncList.
                            if (props.IncludeStructure)
                            {
                                // Builds the child's distinguished name, escaping commas in the
                                // name. For example, Name "Sales, EU" under "OU=Corp,DC=x,DC=y"
                                // gives "OU=Sales\, EU,OU=Corp,DC=x,DC=y". The child's exclusion
                                // is checked against this exact string.
                                string ouPath = sPrefixKey + sp.Name.Replace(",", "\\,") + "," + props.OU;
                                if (!OUInExcludes(ouPath, props.ExcludeOU))
                                {
                                    // The clone carries the child's path into the recursive call
                                    // while props keeps the current OU for phase two. All other
                                    // settings are inherited by the child.
                                    ActiveDirectoryProperties cloneProps = (ActiveDirectoryProperties)props.Clone();
                                    cloneProps.OU = ouPath;
                                    // With FlatSync the child's computers go into the same list
                                    // and no folder node is made. Otherwise the folder is added
                                    // first and its Childs receive the child's content. The
                                    // recursive return value is ignored, so a failing child
                                    // reports its own error and the walk continues.
                                    if (props.FlatSync)
                                    {
                                        CreateADSourceStructureList_OU(cloneProps, ref syncList);
                                    }
                                    else
                                    {
                                        syncList.Add(sp);
                                        sp.Childs = new List<SyncParameter>();
                                        CreateADSourceStructureList_OU(cloneProps, ref sp.Childs);
                                    }
                                }
                            }

                        } while (dp.SetNextSearchObject());
                    }
                }
                // Phase two collects the computers of props.OU with a fresh provider built the
                // same way as in phase one.
                if (!OUInExcludes(props.OU, props.ExcludeOU))
                {
                    string[] ouComponents = props.OU.Split(new char[] { ',' });
                    string adProviderString = string.Empty;
                    foreach (string ouComp in ouComponents)
                    {
                        if (ouComp.StartsWith("DC="))
                        {
                            string sComp = ouComp.Replace("DC=", string.Empty);
                            adProviderString += sComp + ".";
                        }
                    }
                    if (adProviderString.EndsWith("."))
                        adProviderString = adProviderString.Substring(0, adProviderString.Length - 1);

                    DirProvider dp = null;
                    if (!Guid.Empty.Equals(props.CredentialsId))
                    {
                        CredentialsParameter cp = StandardItemHelper.GetCredentials(props.CredentialsId);
                        if (cp == null)
                            throw new Exception(Resources.SyncErrorReadingCreds);
                        dp = GetDirProvider.GetProvider(adProviderString, cp.CredentialsProperties.Username, vSecureIT2.GetClearTextPassword(cp.CredentialsProperties.Password));
                    }
                    else
                    {
                        dp = GetDirProvider.GetProvider(adProviderString);
                    }


                    // With IncludeStructure only computers directly in props.OU are taken, since
                    // sub-containers were handled by recursion; otherwise the whole subtree is
                    // searched.
                    Int32 foundDevices = dp.SearchDirObject("objectCategory=computer", props.OU, props.IncludeStructure ? DirSearchType.OneLevel : DirSearchType.SubTree, new string[] { "Name", "dNSHostName", "objectSid", "Description", "userAccountControl" }, true);

                    if (foundDevices > 0)
                    {
                        do
                        {
                            Int32 uac = dp.GetInt32ForSearchObject("userAccountControl");

                            // Disabled computers are filtered exactly as in the group builder. The
                            // continue still reaches the while condition, so the search moves on
                            // to the next result.
                            if (!props.SyncDeactivatedObjects && ((uac & 0x0002) != 0))
                                continue;

                            byte[] b = dp.GetByteArrayForSearchObject("objectSid");
                            string strBinaryGuid = string.Empty;
                            foreach (byte data in b)
                            {
                                strBinaryGuid += data.ToString();
                            }

                            SyncParameter sp = new SyncParameter();
                            sp.Description = dp.GetStringForSearchObject("Description");

                            string adName = dp.GetStringForSearchObject("Name");
                            string dnsName = dp.GetStringForSearchObject("dNSHostName");


                            // Same name mapping as in the group builder. The existing example
                            // there applies to both description mappings.
                            switch (props.NameMapping)
                            {

                                case ActiveDirectoryProperties.SyncNameMapping.NameName:
                                    sp.Name = adName;
                                    sp.ComputerName = sp.Name;
                                    break;

                                case ActiveDirectoryProperties.SyncNameMapping.NameFQDN:
                                    sp.Name = adName;
                                    sp.ComputerName = dnsName;
                                    break;

                                case ActiveDirectoryProperties.SyncNameMapping.NameDescName:
                                    sp.Name = adName;
                                    if (!string.IsNullOrEmpty(sp.Description))
                                        sp.Name += " (" + sp.Description + ")";
                                    sp.ComputerName = adName;
                                    break;

                                case ActiveDirectoryProperties.SyncNameMapping.NameDescFQDN:
                                    sp.Name = adName;
                                    if (!string.IsNullOrEmpty(sp.Description))
                                        sp.Name += " (" + sp.Description + ")";
                                    sp.ComputerName = dnsName;
                                    break;

                                case ActiveDirectoryProperties.SyncNameMapping.FQDNFQDN:
                                    sp.Name = dnsName;
                                    sp.ComputerName = sp.Name;
                                    break;

                            }

                            sp.ExternalIdentifier = strBinaryGuid;
                            sp.Protocol = props.Protocol;
                            sp.NodeTypeId = NodeTypeIds.Connection;

                            if (syncList == null)
                                syncList = new List<SyncParameter>();

                            // Every search result that was not filtered out is appended; there is
                            // no Contains check here, unlike in the group builder.
                            syncList.Add(sp);
                        } while (dp.SetNextSearchObject());
                    }
                }
            }
            catch (Exception ex)
            {
                // An error in either phase ends the method. Folders and computers added before it,
                // including those from deeper recursion, stay in syncList.
                MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, Resources.SyncErrorReadingFromAD, ex);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Collects every computer in the subtree of props.OU into newDevices. When
        /// IncludeStructure is set, it also records each non-excluded direct child container in
        /// ouList, keyed by its joined objectGuid bytes or by its name depending on CompareField.
        /// Returns false if either directory pass throws, and true otherwise, including when
        /// props.OU is excluded.
        /// </summary>
        public static bool SyncADFolder(Guid itemId, ActiveDirectoryProperties props)
        {
            List<SyncParameter> newDevices = new List<SyncParameter>();

            IBaseItem bi = DataAccessor.BaseItemGet(itemId);
            try
            {
                if (!OUInExcludes(props.OU, props.ExcludeOU))
                {
                    string[] ouComponents = props.OU.Split(new char[] { ',' });
                    string adProviderString = string.Empty;
                    foreach (string ouComp in ouComponents)
                    {
                        if (ouComp.StartsWith("DC="))
                        {
                            string sComp = ouComp.Replace("DC=", string.Empty);
                            adProviderString += sComp + ".";
                        }
                    }
                    if (adProviderString.EndsWith("."))
                        adProviderString = adProviderString.Substring(0, adProviderString.Length - 1);

                    DirProvider dp = null;
                    if (!Guid.Empty.Equals(props.CredentialsId))
                    {
                        CredentialsParameter cp = StandardItemHelper.GetCredentials(props.CredentialsId);
                        dp = GetDirProvider.GetProvider(adProviderString, cp.CredentialsProperties.Username, vSecureIT2.GetClearTextPassword(cp.CredentialsProperties.Password));
                    }
                    else
                    {
                        dp = GetDirProvider.GetProvider(adProviderString);
                    }

                    // This search always covers the whole subtree and does not request
                    // userAccountControl, so disabled computers are not filtered here.
                    Int32 foundDevices = dp.SearchDirObject("objectCategory=computer", props.OU, DirSearchType.SubTree, new string[] { "Name", "dNSHostName", "objectSid", "Description" }, true);

                    if (foundDevices > 0)
                    {
                        do
                        {
                            byte[] b = dp.GetByteArrayForSearchObject("objectSid");
                            string strBinaryGuid = string.Empty;
                            foreach (byte data in b)
                            {
                                strBinaryGuid += data.ToString();
                            }

                            SyncParameter sp = new SyncParameter();
                            sp.Description = dp.GetStringForSearchObject("Description");
                            // Only three mappings are handled. NameDescName and NameDescFQDN leave
                            // Name and ComputerName unset on the device.
                            if (props.NameMapping == ActiveDirectoryProperties.SyncNameMapping.NameName)
                            {
                                sp.Name = dp.GetStringForSearchObject("Name");
                                sp.ComputerName = sp.Name;
                            }
                            else if (props.NameMapping == ActiveDirectoryProperties.SyncNameMapping.NameFQDN)
                            {
                                sp.Name = dp.GetStringForSearchObject("Name");
                                sp.ComputerName = dp.GetStringForSearchObject("dNSHostName");
                            }
                            else if (props.NameMapping == ActiveDirectoryProperties.SyncNameMapping.FQDNFQDN)
                            {
                                sp.Name = dp.GetStringForSearchObject("dNSHostName");
                                sp.ComputerName = sp.Name;
                            }
                            sp.ExternalIdentifier = strBinaryGuid;
                            sp.NodeTypeId = NodeTypeIds.Connection;
                            sp.Protocol = props.Protocol;
                            newDevices.Add(sp);

                            
                        } while (dp.SetNextSearchObject());
                    }
                }



            }
            catch (Exception ex)
            {
                MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, Resources.SyncErrorReadingFromAD, ex);
                return false;
            }

            /*************************************************************************
             * Synchronize folders
             * ***********************************************************************/
            if (props.IncludeStructure)
            {
                // Dictionary.Add throws on a duplicate key. Two child containers with the same
                // name, when keyed by name, raise an exception that the catch below reports as an
                // AD read error with a false result.
                Dictionary<string, object> ouList = new Dictionary<string, object>();

                try
                {
                    if (!OUInExcludes(props.OU, props.ExcludeOU))
                    {
                        string[] ouComponents = props.OU.Split(new char[] { ',' });
                        string adProviderString = string.Empty;
                        foreach (string ouComp in ouComponents)
                        {
                            if (ouComp.StartsWith("DC="))
                            {
                                string sComp = ouComp.Replace("DC=", string.Empty);
                                adProviderString += sComp + ".";
                            }
                        }
                        if (adProviderString.EndsWith("."))
                            adProviderString = adProviderString.Substring(0, adProviderString.Length - 1);

                        DirProvider dp = null;
                        if (!Guid.Empty.Equals(props.CredentialsId))
                        {
                            CredentialsParameter cp = StandardItemHelper.GetCredentials(props.CredentialsId);
                            if (cp == null)
                                throw new Exception(Resources.SyncErrorReadingCreds);
                            dp = GetDirProvider.GetProvider(adProviderString, cp.CredentialsProperties.Username, vSecureIT2.GetClearTextPassword(cp.CredentialsProperties.Password));
                        }
                        else
                        {
                            dp = GetDirProvider.GetProvider(adProviderString);
                        }

                        Int32 foundOUs = dp.SearchDirObject("(|(objectClass=organizationalUnit)(objectClass=Container)(objectClass=builtInDomain))", props.OU, DirSearchType.OneLevel, new string[] { "Name", "objectGuid", "Description", "objectClass" }, true);
                        if (foundOUs > 0)
                        {
                            do
                            {
                                byte[] b = dp.GetByteArrayForSearchObject("objectGuid");
                                string strBinaryObjectGuid = string.Empty;
                                foreach (byte data in b)
                                {
                                    strBinaryObjectGuid += data.ToString();
                                }
                                StringCollection sc = CommonHelper.Helper.Helper.StringCollectionToUpper(dp.GetStringCollectionForSearchObject("objectClass"));

                                SyncParameter sp = new SyncParameter();
                                string sPrefixKey;
                                if (sc.Contains("ORGANIZATIONALUNIT"))
                                {
                                    sPrefixKey = "OU=";
                                }
                                else if (sc.Contains("CONTAINER"))
                                {
                                    sPrefixKey = "CN=";
                                }
                                else
                                {
                                    sPrefixKey = "CN=";
                                }
                                sp.Description = dp.GetStringForSearchObject("Description");
                                sp.Name = dp.GetStringForSearchObject("Name");
                                sp.ExternalIdentifier = strBinaryObjectGuid;
                                sp.NodeTypeId = NodeTypeIds.FolderConnections;

                                // The child's distinguished name is built the same way as in
                                // CreateADSourceStructureList_OU, so the same exclude entries
                                // apply to both.
                                if (!OUInExcludes(sPrefixKey + dp.GetStringForSearchObject("Name").Replace(",", "\\,") + "," + props.OU, props.ExcludeOU))
                                {
                                    // With CompareField set to objectSid, the key is the joined
                                    // objectGuid string of the container; any other setting keys
                                    // by its name. Each value is the props object passed in.
                                    if (props.CompareField == ActiveDirectoryProperties.SyncField.objectSid)
                                    {
                                        ouList.Add(strBinaryObjectGuid, props);
                                    }
                                    else
                                    {
                                        ouList.Add(sp.Name, props);
                                    }
                                }
                            } while (dp.SetNextSearchObject());
                        }
                    }




                }
                catch (Exception ex)
                {
                    MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, Resources.SyncErrorReadingFromAD, ex);
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Each '||'-separated entry is compared with the whole distinguished name, exactly and
        /// case-sensitively, so a parent entry does not match its children's names. For
        /// "OU=A,DC=x||OU=B,DC=x" there are two entries, and "ou=a,dc=x" matches neither. An empty
        /// string gives no entries and false. A null string makes Split throw, which the callers'
        /// catch blocks report.
        /// </summary>
        private static bool OUInExcludes(string ou, string excludes)
        {
            string[] seperator = new string[] { "||" };
            string[] splittedExcludes = excludes.Split(seperator, StringSplitOptions.RemoveEmptyEntries);
            foreach (string exclude in splittedExcludes)
            {
                if (exclude == ou)
                {
                    return true;
                }
            }
            return false;
        }
        #endregion "Helper functions"
    }
}
