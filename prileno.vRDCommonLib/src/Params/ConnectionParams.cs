/*
 * Holds every setting of one remote connection, split into a general part, a credentials part and
 * one sub-object per protocol, plus a few public bookkeeping fields. A shared static template,
 * loaded by Initialize from a store provider or replaced by SetDefaults, seeds each object made
 * with the parameterless constructor, which hands it to the copy constructor to copy setting by
 * setting. Port reads and writes the port of whichever protocol sub-object ConnProtocol selects.
 * Equals compares the public fields by reflection and then each sub-object and the security list,
 * while Clone copies memberwise and then replaces each sub-object with its own clone.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Data;
using prileno.vCCCommonLib.Configuration;
using prileno.vRDCommonLib.Interfaces;
using prileno.vCCCommonLib.Security;
using System.Windows.Forms;
using prileno.vCCCommonLib;

namespace prileno.vRDCommonLib.Params
{
	/// <summary>
	/// Serializable, so every field, including the sub-objects and the security list, must itself
	/// be serializable for the object graph to be written.
	/// </summary>
	[Serializable]
	public class ConnectionParams : System.ICloneable, System.IComparable
	{
		#region private data members

		
		/// <summary>
		/// Shared template copied by the parameterless constructor. It stays null until Initialize
		/// or SetDefaults runs, and MemberwiseClone in Clone does not touch it because it is
		/// static.
		/// </summary>
		private static ConnectionParams defaultParams;

		// We use a private member and public properties for these
		private int m_MonitorId = -1;
		

		/// <summary>
		/// The copy constructor does not copy this, so objects built from the defaults start with
		/// null here, and Clone shares the same reference through MemberwiseClone.
		/// </summary>
		private CredentialsParams m_Credentials;

		/// <summary>
		/// Separate from GeneralParams.ConnectionPlace, which is the value the copy constructor
		/// copies; this one is not copied.
		/// </summary>
		private ConnectionPlace m_ConnPlace;

		/// <summary>
		/// Selects which sub-object the Port property uses. It starts at the enum's default value
		/// and is not copied by the copy constructor.
		/// </summary>
		private ConnectionProtocol m_ConnProtocol;

		private bool m_QuickConnect = false;

		private string m_QuickConnectPort = string.Empty;

		private Guid m_TabId = Guid.Empty;

		/// <summary>
		/// The sub-objects are created eagerly so the copy constructor can assign into them
		/// directly and Port never meets a null sub-object unless a setter assigns null.
		/// </summary>
		private ConnectionGeneralParams m_GeneralParams = new ConnectionGeneralParams();

		private ConnectionCredentialsParams m_CredentialsParams = new ConnectionCredentialsParams();		

		private ConnectionRDPParams m_RDPParams = new ConnectionRDPParams();

		private ConnectionRDPAdvancedParams m_RDPAdvancedParams = new ConnectionRDPAdvancedParams();

		private ConnectionICAParams m_ICAParams = new ConnectionICAParams();

		private ConnectionVNCParams m_VNCParams = new ConnectionVNCParams();

		private ConnectionSSHParams m_SSHParams = new ConnectionSSHParams();

		private ConnectionTelnetParams m_TelnetParams = new ConnectionTelnetParams();

		private ConnectionHttpParams m_HttpParams = new ConnectionHttpParams();

		/// <summary>
		/// Unlike the other protocol sub-objects, its Port is an int, so Port reads and writes it
		/// without parsing.
		/// </summary>
		private ConnectionExtAppParams m_ExtAppParams = new ConnectionExtAppParams();

		// We always use the public property for these
		private List<SecurityGroupAssignments> m_SecurityParams = new List<SecurityGroupAssignments>();

		#endregion

		#region public data members

		/// <summary>
		/// The public fields below are the ones Equals compares by reflection. The copy constructor
		/// copies none of them, so each new object keeps these initial values.
		/// </summary>
		public int Id = -1;

		public int ParentId = 0;

		public bool DoNotSetLocation = false;

		public bool StartDelayed = false;

		/// <summary>
		/// Set when the object is created, so two fresh objects built at different moments usually
		/// differ in Equals. Equals also expects every public field to be non-null, because it
		/// calls Equals on each field's value.
		/// </summary>
		public DateTime LastUpdate = DateTime.Now;

		public string LastUpdateBy = "";

		public int OrderNum = 0;

		/// <summary>
		/// CompareTo checks only this object's flag, not the other object's, to choose between name
		/// and OrderNum ordering.
		/// </summary>
		public bool SortAlpha = false;

		#endregion

		#region public properties

		/// <summary>
		/// The setter accepts null; the copy constructor and Clone then leave the target's list as
		/// it was instead of copying.
		/// </summary>
		public List<SecurityGroupAssignments> SecurityParams
		{
			get { return m_SecurityParams; }
			set { m_SecurityParams = value; }
		}

		/// <summary>
		/// Routes to the port of the sub-object that matches ConnProtocol. For example, with
		/// ConnProtocol set to RDP, setting 3390 stores the string "3390" in RDPParams.Port and
		/// reading parses it back to 3390.
		/// </summary>
		public int Port
		{
			get
			{
				switch (m_ConnProtocol)
				{
					case ConnectionProtocol.RDP:
						{
							// String ports go through int.Parse, so an empty or non-numeric port
							// string throws FormatException here rather than returning 0.
							return int.Parse(m_RDPParams.Port);
						}
					case ConnectionProtocol.ICA:
						{
							return int.Parse(m_ICAParams.Port);
						}
					case ConnectionProtocol.VNC:
						{
							return int.Parse(m_VNCParams.Port);
						}
					case ConnectionProtocol.SSH:
						{
							return int.Parse(m_SSHParams.Port);
						}
			        case ConnectionProtocol.Telnet:
                    {
                        return int.Parse(m_TelnetParams.Port);
                    }
					case ConnectionProtocol.HTTP:
						{
							// HTTP has no port in this model, so reading gives 0 and the setter
							// ignores writes for it.
							return 0;
						}
					case ConnectionProtocol.ExtApp:
				    {
				        return m_ExtAppParams.Port;
				    }
					// Any protocol without its own case reads as 0, and the setter has no default
					// branch, so writes for such protocols are dropped.
					default:
						{
							return 0;
						}						
				}
			}
			set
			{
				switch (m_ConnProtocol)
				{
					case ConnectionProtocol.RDP:
						{
							m_RDPParams.Port = value.ToString();
							break;
						}
					case ConnectionProtocol.ICA:
						{
							m_ICAParams.Port = value.ToString();
							break;
						}
					case ConnectionProtocol.VNC:
						{
							m_VNCParams.Port = value.ToString();
							break;
						}
					case ConnectionProtocol.SSH:
						{
							m_SSHParams.Port = value.ToString();
							break;
						}
                    case ConnectionProtocol.Telnet:
                        {
                            m_TelnetParams.Port = value.ToString();
                            break;
                        }
					case ConnectionProtocol.HTTP:
						{
							break;
						}
					case ConnectionProtocol.ExtApp:
					    {
					        m_ExtAppParams.Port = value;
					        break;
					    }
				}
			}

		}
		/// <summary>
		/// Build the tooltip for the connection
		/// </summary>
		/// <param name="param">The connection parameters</param>
		/// <returns>The tooltip for the connection</returns>
		public static string GetConnectionToolTip(ConnectionGeneralParams param)
		{
			// Reads the user's tooltip choice from the profile, falling back to 5 when unset. The
			// int is cast straight to the enum, so an unknown value lands in the default branch
			// below.
			HoverConnectionTooltip hconn = (HoverConnectionTooltip)ProfileData.GetValueAsInt32(ProfileKeys.HoverConnection, 5);
			string strProtocol = param.DefaultProtocol.ToString();
			if (param.DefaultProtocol == ConnectionProtocol.HTTP)
			{
				// HTTP connections are labelled "HTTP/S" so the tooltip covers both schemes.
				strProtocol += "/S";
			}
			switch (hconn)
			{
				case HoverConnectionTooltip.Description:
					return param.Description;
				case HoverConnectionTooltip.ProtocolDescription:
					// The description is added with a " - " separator only when it is non-empty.
					// For example, protocol RDP with description "Web server" gives "RDP - Web
					// server", and with no description just "RDP".
					return strProtocol + (string.IsNullOrEmpty(param.Description) ? string.Empty : " - " + param.Description);
				case HoverConnectionTooltip.Protocol:
					return strProtocol;
				case HoverConnectionTooltip.Servername:
					return param.ServerName;
				case HoverConnectionTooltip.ServernameDescription:
					return param.ServerName + (string.IsNullOrEmpty(param.Description) ? string.Empty : " - " + param.Description);
				case HoverConnectionTooltip.ServernameProtocol:
					// Unlike the description cases, the separator is always added here, so an
					// empty server name yields a tooltip that starts with " - ".
					return param.ServerName + " - " + strProtocol;
				case HoverConnectionTooltip.ServernameProtocolDescription:
					return param.ServerName + " - " + strProtocol + (string.IsNullOrEmpty(param.Description) ? string.Empty : " - " + param.Description);
				// Unrecognised settings fall back to showing only the protocol name.
				default:
					return strProtocol;
			}
		}

		public CredentialsParams Credentials
		{
			get { return m_Credentials; }
			set { m_Credentials = value; }
		}

		public int MonitorId
		{
			get { return m_MonitorId; }
			set { m_MonitorId = value; }
		}

		public ConnectionPlace ConnPlace
		{
			get { return m_ConnPlace; }
			set { m_ConnPlace = value; }
		}

		public ConnectionProtocol ConnProtocol
		{
			get { return m_ConnProtocol; }
			set { m_ConnProtocol = value; }
		}

		public bool QuickConnect
		{
			get { return m_QuickConnect; }
			set { m_QuickConnect = value; }
		}

		public string QuickConnectPort
		{
			get { return m_QuickConnectPort; }
			set { m_QuickConnectPort = value; }
		}

		public Guid TabId
		{
			get { return m_TabId; }
			set { m_TabId = value; }
		}

		public ConnectionGeneralParams GeneralParams
		{
			get { return m_GeneralParams; }
			set { m_GeneralParams = value; }
		}

		public ConnectionCredentialsParams CredentialsParams
		{
			get { return m_CredentialsParams; }
			set { m_CredentialsParams = value; }
		}
		public ConnectionRDPParams RDPParams
		{
			get { return m_RDPParams; }
			set { m_RDPParams = value; }
		}		

		public ConnectionRDPAdvancedParams RDPAdvancedParams
		{
			get { return m_RDPAdvancedParams; }
			set { m_RDPAdvancedParams = value; }
		}

		public ConnectionICAParams ICAParams
		{
			get { return m_ICAParams; }
			set { m_ICAParams = value; }
		}

		public ConnectionVNCParams VNCParams
		{
			get { return m_VNCParams; }
			set { m_VNCParams = value; }
		}

		public ConnectionSSHParams SSHParams
		{
			get { return m_SSHParams; }
			set { m_SSHParams = value; }
		}

        public ConnectionTelnetParams TelnetParams
        {
            get { return m_TelnetParams; }
            set { m_TelnetParams = value; }
        }

		public ConnectionHttpParams HttpParams
		{
			get { return m_HttpParams; }
			set { m_HttpParams = value; }
		}

        public ConnectionExtAppParams ExtAppParams
        {
            get { return m_ExtAppParams; }
            set { m_ExtAppParams = value; }
        }

		#endregion

		#region public methods

		/// <summary>
		/// Must run before the parameterless constructor is relied on for stored defaults. It opens
		/// the provider, reads the stored default connection and closes the provider again.
		/// </summary>
		public static void Initialize(IStoreProvider storeProvider)
		{
			storeProvider.OpenConnection();
			defaultParams = storeProvider.GetDefaultConnection();
			storeProvider.CloseConnection();
			// When the store has no default connection, the template becomes an object built from
			// null, which copies nothing and so holds only field initialiser values.
			if (defaultParams == null)
			{
				defaultParams = new ConnectionParams(null);
			}
		}
		
		/// <summary>
		/// Copies the shared template. Before Initialize or SetDefaults runs, the template is null
		/// and the new object keeps only its field initialiser values.
		/// </summary>
		public ConnectionParams() : this(defaultParams)
		{
		}

		/// <summary>
		/// Stores the reference rather than a copy, so later changes to connParams also change what
		/// new objects inherit. It persists through StoreManager.StoreProvider, not through the
		/// provider passed to Initialize.
		/// </summary>
		public static void SetDefaults(ConnectionParams connParams)
		{
			defaultParams = connParams;			
			StoreManager.StoreProvider.OpenConnection();
			StoreManager.StoreProvider.SetDefaultConnection(connParams);
			StoreManager.StoreProvider.CloseConnection();
		}

		/// <summary>
		/// Copies the listed settings one by one into this object's already-created sub-objects.
		/// Anything not listed, such as the public fields, ConnProtocol, Credentials and all of
		/// HttpParams, keeps its initial value. A setting added to a sub-object is inherited from
		/// the defaults only once it is added here.
		/// </summary>
		public ConnectionParams(ConnectionParams sourceParams)
		{
			if (sourceParams != null)
			{				
				//general

				// ExternalIdent
				GeneralParams.ExternalIdent = sourceParams.GeneralParams.ExternalIdent;

				//ConnectionName
				GeneralParams.ConnectionName = sourceParams.GeneralParams.ConnectionName;
				
				//ServerName
				GeneralParams.ServerName = sourceParams.GeneralParams.ServerName;

				//MacAddress
				GeneralParams.MACAddress = sourceParams.GeneralParams.MACAddress;

				// MgmtBoardUrl
				GeneralParams.MgmtBoardUrl = sourceParams.GeneralParams.MgmtBoardUrl;

				//Description
				GeneralParams.Description = sourceParams.GeneralParams.Description;

				//PreExtAppId
				GeneralParams.PreExtAppId = sourceParams.GeneralParams.PreExtAppId;

				//PostExtAppId
				GeneralParams.PostExtAppId = sourceParams.GeneralParams.PostExtAppId;

				// Monitor
				GeneralParams.Monitor = sourceParams.GeneralParams.Monitor;

				//TabColorStyle
				GeneralParams.TabColorStyle = sourceParams.GeneralParams.TabColorStyle;

				//TabColor
				GeneralParams.TabColor = sourceParams.GeneralParams.TabColor;

				//ConnectionPlace
				GeneralParams.ConnectionPlace = sourceParams.GeneralParams.ConnectionPlace;

				//AutoSize
				GeneralParams.AutoSize = sourceParams.GeneralParams.AutoSize;

				//ResolutionX
				GeneralParams.ResolutionX = sourceParams.GeneralParams.ResolutionX;

				//ResolutionY
				GeneralParams.ResolutionY = sourceParams.GeneralParams.ResolutionY;

				//DefaultProtocol
				GeneralParams.DefaultProtocol = sourceParams.GeneralParams.DefaultProtocol;

				//IconId
				GeneralParams.IconId = sourceParams.GeneralParams.IconId;

				//credentials

				//CredentialsUsage
				CredentialsParams.CredentialsUsage = sourceParams.CredentialsParams.CredentialsUsage;

				//DefaultCredId
				CredentialsParams.DefaultCredId = sourceParams.CredentialsParams.DefaultCredId;

				//CredentialsId
				CredentialsParams.CredentialsId = sourceParams.CredentialsParams.CredentialsId;


				//RDP Params

				//Port
				RDPParams.Port = sourceParams.RDPParams.Port;

				//Console
				RDPParams.Console = sourceParams.RDPParams.Console;

				//ClipBoard
				RDPParams.ClipBoard = sourceParams.RDPParams.ClipBoard;

				//Printer
				RDPParams.Printer = sourceParams.RDPParams.Printer;

				//Serial
				RDPParams.Serial = sourceParams.RDPParams.Serial;

				//LocalDrives
				RDPParams.LocalDrives = sourceParams.RDPParams.LocalDrives;

				//PlugAndPlayDevices
				RDPParams.PlugAndPlayDevices = sourceParams.RDPParams.PlugAndPlayDevices;

				//SmartCard
				RDPParams.SmartCard = sourceParams.RDPParams.SmartCard;

				//EnableFontSmoothing
				RDPParams.EnableFontSmoothing = sourceParams.RDPParams.EnableFontSmoothing;

				//EnableDesktopComposition
				RDPParams.EnableDesktopComposition = sourceParams.RDPParams.EnableDesktopComposition;

				//DesktopBackground
				RDPParams.DesktopBackground = sourceParams.RDPParams.DesktopBackground;

				//WindowDrag
				RDPParams.WindowDrag = sourceParams.RDPParams.WindowDrag;

				//Themes
				RDPParams.Themes = sourceParams.RDPParams.Themes;

				//BitmapCaching
				RDPParams.BitmapCaching = sourceParams.RDPParams.BitmapCaching;

				//SmartSizing
				RDPParams.SmartSizing = sourceParams.RDPParams.SmartSizing;

				//DisplayConnectionBar
				RDPParams.DisplayConnectionBar = sourceParams.RDPParams.DisplayConnectionBar;

				//ReconnectIfDropped
				RDPParams.ReconnectIfDropped = sourceParams.RDPParams.ReconnectIfDropped;

				//DirectX
				RDPParams.DirectX = sourceParams.RDPParams.DirectX;

				//RemoteAudioPlayback
				RDPParams.RemoteAudioPlayback = sourceParams.RDPParams.RemoteAudioPlayback;

				//RemoteAudioRecording
				RDPParams.RemoteAudioRecording = sourceParams.RDPParams.RemoteAudioRecording;

				//KeyboardMode
				RDPParams.KeyboardMode = sourceParams.RDPParams.KeyboardMode;

				//ColorDepth
				RDPParams.ColorDepth = sourceParams.RDPParams.ColorDepth;

				//TSGUsageMethod
				RDPAdvancedParams.TSGUsageMethod = sourceParams.RDPAdvancedParams.TSGUsageMethod;

				//TSGServerName
				RDPAdvancedParams.TSGServerName = sourceParams.RDPAdvancedParams.TSGServerName;

				//TSGBypass
				RDPAdvancedParams.TSGBypass = sourceParams.RDPAdvancedParams.TSGBypass;

				//TSGCredentialsId
				RDPAdvancedParams.TSGCredentialsId = sourceParams.RDPAdvancedParams.TSGCredentialsId;

				//AuthenticationLevel
				RDPAdvancedParams.AuthenticationLevel = sourceParams.RDPAdvancedParams.AuthenticationLevel;

				//UseStartProgram
				RDPAdvancedParams.UseStartProgram = sourceParams.RDPAdvancedParams.UseStartProgram;

				//StartProgram
				RDPAdvancedParams.StartProgram = sourceParams.RDPAdvancedParams.StartProgram;

				//WorkDir
				RDPAdvancedParams.WorkDir = sourceParams.RDPAdvancedParams.WorkDir;


				//ICA Params

				//Port
				ICAParams.Port = sourceParams.ICAParams.Port;

				//Encryption
				ICAParams.Encryption = sourceParams.ICAParams.Encryption;

				//LocalDrives
				ICAParams.LocalDrives = sourceParams.ICAParams.LocalDrives;

				//Printer
				ICAParams.Printer = sourceParams.ICAParams.Printer;

				//LPTPort
				ICAParams.LPTPort = sourceParams.ICAParams.LPTPort;

				//COMPort
				ICAParams.COMPort = sourceParams.ICAParams.COMPort;

				//Compression
				ICAParams.Compression = sourceParams.ICAParams.Compression;

				//BitmapCaching
				ICAParams.BitmapCaching = sourceParams.ICAParams.BitmapCaching;

				//Queue
				ICAParams.Queue = sourceParams.ICAParams.Queue;

				//SessionReliability
				ICAParams.SessionReliability = sourceParams.ICAParams.SessionReliability;

				//SmartSizing
				ICAParams.SmartSizing = sourceParams.ICAParams.SmartSizing;

				//RemoteAudio
				ICAParams.RemoteAudio = sourceParams.ICAParams.RemoteAudio;

				//ColorDepth
				ICAParams.ColorDepth = sourceParams.ICAParams.ColorDepth;


				// VNC Params

				//Port
				VNCParams.Port = sourceParams.VNCParams.Port;

				//Authentication
				VNCParams.Authentication = sourceParams.VNCParams.Authentication;

				//Encoding
				VNCParams.Encoding = sourceParams.VNCParams.Encoding;

				//CopyRect
				VNCParams.CopyRect = sourceParams.VNCParams.CopyRect;

				//SharedConnection
				VNCParams.SharedConnection = sourceParams.VNCParams.SharedConnection;

				//ViewOnly
				VNCParams.ViewOnly = sourceParams.VNCParams.ViewOnly;

				//Cursor
				VNCParams.Cursor = sourceParams.VNCParams.Cursor;

				//CursorShape
				VNCParams.CursorShape = sourceParams.VNCParams.CursorShape;

				//AutoSizeMode
				VNCParams.AutoSizeMode = sourceParams.VNCParams.AutoSizeMode;

				//CustomCompression
				VNCParams.CustomCompression = sourceParams.VNCParams.CustomCompression;

				//CustomCompressionValue
				VNCParams.CustomCompressionValue = sourceParams.VNCParams.CustomCompressionValue;

				//JPEGCompression
				VNCParams.JPEGCompression = sourceParams.VNCParams.JPEGCompression;

				//JPEGCompressionValue
				VNCParams.JPEGCompressionValue = sourceParams.VNCParams.JPEGCompressionValue;

				//Enable8BitColor
				VNCParams.Enable8BitColor = sourceParams.VNCParams.Enable8BitColor;

				//Emulate3Button
				VNCParams.Emulate3Button = sourceParams.VNCParams.Emulate3Button;

				//SwapButtons
				VNCParams.SwapButtons = sourceParams.VNCParams.SwapButtons;

				//Clipboard
				VNCParams.Clipboard = sourceParams.VNCParams.Clipboard;

				//ProxyType
				VNCParams.ProxyType = sourceParams.VNCParams.ProxyType;

				//ProxyIP
				VNCParams.ProxyIP = sourceParams.VNCParams.ProxyIP;

				//ProxyPort
				VNCParams.ProxyPort = sourceParams.VNCParams.ProxyPort;

				//ProxyCredentialsId
				VNCParams.ProxyCredentialsId = sourceParams.VNCParams.ProxyCredentialsId;

				//DSMKeyStorage
				VNCParams.DSMKeyStorage = sourceParams.VNCParams.DSMKeyStorage;

				//DSMKeyPath
				VNCParams.DSMKeyPath = sourceParams.VNCParams.DSMKeyPath;

				//DSMKeyHex
				VNCParams.DSMKeyHex = sourceParams.VNCParams.DSMKeyHex;


				//SSH Params

				//PuTTYSession
				SSHParams.PuTTYSession = sourceParams.SSHParams.PuTTYSession;

				//Port
				SSHParams.Port = sourceParams.SSHParams.Port;

				//Compression
				SSHParams.Compression = sourceParams.SSHParams.Compression;


				//Telnet Params

				//PuTTYSession
                TelnetParams.PuTTYSession = sourceParams.TelnetParams.PuTTYSession;

				//Port
                TelnetParams.Port = sourceParams.TelnetParams.Port;


                //External App Params
                ExtAppParams.ExternalAppId = sourceParams.ExtAppParams.ExternalAppId;
                // The external application port is an int, so it is copied as a number, not as a
                // string.
                ExtAppParams.Port = sourceParams.ExtAppParams.Port;
				
				
				//SecurityParams
				if (sourceParams.SecurityParams != null)
				{
					// The list is replaced rather than appended to, and each entry is stored as
					// its own Clone result, so adding or removing entries here leaves the source's
					// list unchanged.
					SecurityParams = new List<SecurityGroupAssignments>();
					foreach (SecurityGroupAssignments sgso in sourceParams.SecurityParams)
					{
						SecurityParams.Add((SecurityGroupAssignments)sgso.Clone());
					}
				}
			}			
		}

		#endregion

		#region object overrides

		/// <summary>
		/// Returns false for null or any other type, since the is check fails for both, before any
		/// member is read.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (!(obj is ConnectionParams))
			{
				return false;
			}

			//Check this classes members
			foreach (FieldInfo field in typeof(ConnectionParams).GetFields())
			{
				if (field.Name == "SecurityParams") continue; //We will check separately
				// GetFields returns only public fields, so private state such as ConnProtocol,
				// QuickConnect, TabId and Credentials does not take part in equality.
				if (!field.GetValue(this).Equals(field.GetValue(obj))) return false;
			}

			// The cast cannot fail here because the type was checked at the start.
			ConnectionParams dbConnParams = (ConnectionParams)obj;

			//Check all subclass members
			if (!dbConnParams.GeneralParams.Equals(this.GeneralParams)) return false;

			if (!dbConnParams.CredentialsParams.Equals(this.CredentialsParams)) return false;

			if (!dbConnParams.RDPParams.Equals(this.RDPParams)) return false;

			if (!dbConnParams.RDPAdvancedParams.Equals(this.RDPAdvancedParams)) return false;

			if (!dbConnParams.ICAParams.Equals(this.ICAParams)) return false;

			if (!dbConnParams.VNCParams.Equals(this.VNCParams)) return false;

			if (!dbConnParams.SSHParams.Equals(this.SSHParams)) return false;

			if (!dbConnParams.TelnetParams.Equals(this.TelnetParams)) return false;

			if (!dbConnParams.HttpParams.Equals(this.HttpParams)) return false;

			if (!dbConnParams.ExtAppParams.Equals(this.ExtAppParams)) return false;

			//Check list params
			if (!SecurityParamHelper.Equals(this.SecurityParams, ((ConnectionParams)obj).SecurityParams)) return false;

			return true;
		}

		/// <summary>
		/// Uses the identity-based hash from object, so hash-based collections match only the same
		/// instance, not objects that Equals reports as equal.
		/// </summary>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		#endregion

		#region IComparable Members

		/// <summary>
		/// Implementation of the IComparable interface. Uses OrderNum.
		/// </summary>
		public int CompareTo(object obj)
		{
			// Compares by connection name when this object's SortAlpha is set, otherwise by
			// OrderNum. For example, OrderNum 2 against 5 gives a negative result. An argument
			// that is not a ConnectionParams throws InvalidCastException, and a null name on this
			// side throws.
			if (this.SortAlpha) return this.GeneralParams.ConnectionName.CompareTo(((ConnectionParams)obj).GeneralParams.ConnectionName);
			return OrderNum.CompareTo(((ConnectionParams)obj).OrderNum);
		}

		#endregion

		#region ICloneable Members

		public object Clone()
		{
			// MemberwiseClone copies all fields, including the public ones, ConnProtocol, TabId
			// and the Credentials reference. The lines below then replace each sub-object with its
			// own clone, so editing the clone's settings leaves this object unchanged.
			ConnectionParams target = (ConnectionParams)this.MemberwiseClone();
			target.ExtAppParams = (ConnectionExtAppParams)ExtAppParams.Clone();
			target.GeneralParams = (ConnectionGeneralParams)GeneralParams.Clone();
			target.HttpParams = (ConnectionHttpParams)HttpParams.Clone();
			target.ICAParams = (ConnectionICAParams)ICAParams.Clone();
			target.VNCParams = (ConnectionVNCParams)VNCParams.Clone();
			target.RDPAdvancedParams = (ConnectionRDPAdvancedParams)RDPAdvancedParams.Clone();
			target.RDPParams = (ConnectionRDPParams)RDPParams.Clone();
			target.CredentialsParams = (ConnectionCredentialsParams)CredentialsParams.Clone();
			target.SSHParams = (ConnectionSSHParams)SSHParams.Clone();
			target.TelnetParams = (ConnectionTelnetParams)TelnetParams.Clone();
			if (SecurityParams != null)
			{
				// The clone gets its own list, but it holds the same entry instances as this
				// object, unlike the copy constructor, which clones each entry.
				target.SecurityParams = new List<SecurityGroupAssignments>();
				foreach (SecurityGroupAssignments sgso in this.SecurityParams)
				{
					target.SecurityParams.Add(sgso);
				}
			}
			return target;
		}

		#endregion
	}
}
