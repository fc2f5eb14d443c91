/*
 * Part of the topic tree control that decides whether the selected tree item may be left and which
 * toolbar actions it offers. LeaveActiveItemPossible asks the detail form whether the item changed
 * and lets the user save, discard or stay. RefreshObjectMenuState builds a fresh MenuObjectData
 * into m_CurrentMenuData from the node type, Edit and Delete permissions, ExtraTag markers, lock
 * status, clipboard and multi-selection. Later steps in it overwrite earlier ones.
 * CustomizeToolbar calls it and pushes each flag to m_ToolbarCaller and the lock state to the
 * detail form. SetExtendedImageId keeps a node's icon in step with its stored image id.
 */
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Helper;
using prileno.CommonLib.Helper;

using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;

namespace prileno.vCCDesktopFrontend.Controls
{
	/// <summary>
	/// Summary description for TopicTreeView.
	/// </summary>
	public partial class TopicTreeViewControl : UserControl, ITopicTreeView
	{
		/// <summary>
		/// Checks whether the current tree view item may be left.
		/// If the details were changed, the user is asked whether to save them.
		/// </summary>
		/// <returns>True if the item may be left</returns>
		public bool LeaveActiveItemPossible()
		{
			// When this flag is set, every other check is skipped.
			if (m_LeaveActiveItemPossibleOverride)
			{
				// We leave always
				return true;
			}
			if (m_DetailFormTemplate == null)
			{
				// No details loaded for the current treeview item
				// so we treat that as leavable
				return true;
			}
			if (FirstSelectedNode == null)
			{
				return true;
			}

			// FirstSelectedNode is known to be non-null here, and GetSelectedTreeNode returns it,
			// so the Tag cast has a node to work on.
			TreeNodeItem nodeItem = (TreeNodeItem)GetSelectedTreeNode().Tag;
			NodeObjectType nodeObjectType = m_NodeObjectTypes.GetItem(nodeItem.ObjectType);
			// Nodes whose type only lists children are left without asking about changes.
			if (nodeObjectType.ViewType == DetailFormViewTypes.ShowChilds)
			{
				return true;
			}
			// For a lockable type, an item whose lock the current user does not hold is left
			// without checking for changes.
			if (nodeObjectType.LockObjectType > ObjectTypes.None && !nodeItem.LockedByCurrentUser)
			{
				return true;
			}

			// Check if some changes was done
			DialogResult result = DialogResult.None;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				// An exception from the save keeps the user on the item, as a failed save does; one
				// from the change check is swallowed, and the item is then treated as leavable.
				if (m_DetailFormTemplate.TreeNodeItemChanged(true))
				{
					result = MessageBox.Show(String.Format(ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.LeaveActiveWhileDataChangedText), nodeItem.Text),
						ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.LeaveActiveWhileDataChangedCaption),
						MessageBoxButtons.YesNoCancel,
						MessageBoxIcon.Warning);
                    // Choosing No matches neither case and falls through to return true, so the
                    // item is left and its changes are not saved.
                    switch (result)
                    {
                        case DialogResult.Yes:
						    // Save and leave
						    bool retValue = m_DetailFormTemplate.TreeNodeItemSave();
						    if (retValue)
						    {
							    // Display a new node text (may be a new node)
							    if (nodeItem.TreeNode.Text != nodeItem.Text)
							    {
								    nodeItem.TreeNode.Text = nodeItem.Text;
							    }
						    }
						    // A failed save returns false and keeps the user on the item; the node
						    // text is only synced after a successful save.
						    return retValue;
                        case DialogResult.Cancel:
						    // Do not leave
						    return false;
                    }
					// Leaving with no further changes
				}
			}
			catch (Exception)
			{
				if (result == DialogResult.Yes)
					return false;
			}
			finally
			{
				// Runs on every exit, including the returns inside the switch, so the wait cursor
				// never stays on.
				this.Cursor = Cursors.Default;
			}

			return true;
		}

		private TreeNode GetTreeNodeAtMousePointer()
		{
			// MousePosition is in screen coordinates, so it is converted to tree client
			// coordinates before the hit test; GetNodeAt gives null when no node is under the
			// pointer.
			Point mousePointer = Control.MousePosition;
			Point nodePoint = m_treeViewDataItems.PointToClient(mousePointer);

			return m_treeViewDataItems.GetNodeAt(nodePoint);
		}

		private TreeNode GetLastClickedTreeNode()
		{
			return m_LastClickedTreeNode;
		}

		/// <summary>
		/// Gets the first selected treeview item
		/// </summary>
		/// <returns></returns>
		public TreeNode GetSelectedTreeNode()
		{
			return FirstSelectedNode;
		}

		public List<TreeNode> GetSelectedTreeNodes()
		{
			List<TreeNode> selection = new List<TreeNode>();

			// With no multi-selection, the single first-selected node is used, so the list has
			// zero or one entry.
			if (SelectedNodes.Count == 0)
			{
				if (FirstSelectedNode != null)
				{
					selection.Add(FirstSelectedNode);
				}
			}
			else
			{
				foreach (TreeNode oneNode in SelectedNodes)
				{
					selection.Add(oneNode);
				}
			}

			return selection;

		}

		public List<ITreeNodeItem> GetSelectedTreeNodeItems()
		{
			List<ITreeNodeItem> selection = new List<ITreeNodeItem>();

			if (SelectedNodes.Count == 0)
			{
				if (FirstSelectedNode != null)
				{
					// The fallback takes CurrentITreeNodeItem, while the multi-select branch takes
					// each node's Tag.
					selection.Add(CurrentITreeNodeItem);
				}
			}
			else
			{
				foreach (TreeNode oneNode in SelectedNodes)
				{
					selection.Add((ITreeNodeItem)oneNode.Tag);
				}
			}

			return selection;
		}

		/// <summary>
		/// Needs FirstSelectedNode to be non-null, because its Tag is cast below; CustomizeToolbar
		/// checks this before calling. The result is also kept in m_CurrentMenuData, which
		/// CustomizeToolbar reads.
		/// </summary>
		private MenuObjectData RefreshObjectMenuState()
		{
			string userIdentityName = String.Empty;
			string LockedBy = string.Empty;
            m_CurrentMenuData = null;
			m_CurrentMenuData = new MenuObjectData();
			NodeObjectType parentNode = GetSelectedTreeNodeType();
			// parentNode and nodeObjectType come from the same call, so both describe the selected
			// node's type.
			NodeObjectType nodeObjectType = GetSelectedTreeNodeType();
			TreeNodeItem item = (TreeNodeItem)FirstSelectedNode.Tag;
			NodeObjectType LockedByType = null;

			if (parentNode.Category)
			{
				m_CurrentMenuData.MenuHistory = false;
			}
			else
			{
				m_CurrentMenuData.MenuHistory = true;
			}
			
			// Determines if the "New" ist possible
			NodeObjectType checkType;
			int noMenuCount = 0;
			// Counts the allowed child types that have a "new" text and are not show-only.
			// Example: child A has text and ShowItemsOnly false, child B has an empty text, so the
			// count is 1 and New is left alone. This step can only switch New off.
			foreach (ChildNodeObjectType oneChildItem in parentNode.AllowedDataItems)
			{
				checkType = m_NodeObjectTypes.GetItem(oneChildItem.ChildObjectType);
				if (checkType.TextForNewItem != "")
				{
					if (!oneChildItem.ShowItemsOnly)
					{
						noMenuCount++;
					}
				}
			}
			if (noMenuCount == 0)
			{
				m_CurrentMenuData.MenuNew = false;
			}
			// Check for lock-status
			if (SecurityAccessor.IsAllowedForSecurityIdent(item.Id, item.ObjectType, item.ExternalIdentifier, "_Edit_"))
			{
				// The lock item is the item itself when its type is the lock type; otherwise it is
				// the nearest ancestor of that type, which may be null.
				if (item.ObjectType == parentNode.LockObjectType)
				{
					m_CurrentMenuData.LockInfoData.LockItem = item;
				}
				else
				{
					m_CurrentMenuData.LockInfoData.LockItem = (TreeNodeItem)TreeNodeHelper.GetParentTreeNodeItemByType(parentNode.LockObjectType, CurrentITreeNodeItem);
				}
				// ExtraTag markers are matched as case-insensitive substrings. NOEDIT hides the
				// lock button and clears the current-user lock flags.
				if (item.ExtraTag.ToUpper().IndexOf("NOEDIT") > -1)
				{
					m_CurrentMenuData.LockInfoData.DisplayType = MenuDisplayType.Nothing;
					m_CurrentMenuData.LockInfoData.ButtonEnabled = false;
					if (m_CurrentMenuData.LockInfoData.LockItem != null)
					{
						m_CurrentMenuData.LockInfoData.LockItem.LockedByCurrentUser = false;
					}
					m_CurrentMenuData.MenuNew = false;
					m_CurrentMenuData.MenuEdit = false;
					m_CurrentMenuData.MenuSave = false;
					item.LockedByCurrentUser = false;
				}
				else if (parentNode.LockObjectType != ObjectTypes.None && m_CurrentMenuData.LockInfoData.LockItem != null)
				{
					m_CurrentMenuData.LockInfoData.DisplayType = MenuDisplayType.Lock;

					// Check for a lock on the item itselfed (if the lockObjectType = nodeObjecttype)
					LockedByType = m_NodeObjectTypes.GetItem(m_CurrentMenuData.LockInfoData.LockItem.ObjectType);
					TreeNodeItem LockedByTreeNodeItem = m_CurrentMenuData.LockInfoData.LockItem;

					LockDb.LoadItemLockStatus(ref LockedByTreeNodeItem, LockedByType);

					TreeNodeItem nodeItemLockedBy = null;
					TreeNodeItem insideParentLocked = item.ParentTreeNodeItem;
					NodeObjectType insideParentLockedType = null;
					NodeObjectType insideLockedByType = null;
					// Walks up the ancestors and checks each self-locking type for a lock.
					// Example: parent P locks itself and grandparent G has LockWithoutChilds. P is
					// checked and the walk moves on; at G the check is skipped and the loop stops,
					// so G is never checked.
					while (insideParentLocked != null)
					{
						// go up to the lock-parent
						insideParentLockedType = this.m_NodeObjectTypes.GetItem(insideParentLocked.ObjectType);
						if (insideParentLockedType.LockObjectType != ObjectTypes.None)
						{
							if (insideParentLockedType.LockWithoutChilds == false)
							{
								if (insideParentLockedType.LockObjectType == insideParentLockedType.ObjectType)
								{
									// A lock from bottom to top, always check
									nodeItemLockedBy = (TreeNodeItem)insideParentLocked.Clone();
									LockDb.LoadItemLockStatus(ref nodeItemLockedBy, insideParentLockedType);
									if (nodeItemLockedBy.Locked)
									{
										//Lock by parentItem
										insideLockedByType = insideParentLockedType;
										// The walk goes on after a hit, so a locked ancestor
										// further up replaces a nearer one.
										LockedByTreeNodeItem = nodeItemLockedBy;
									}
								}
							}
						}
						if (insideParentLockedType.LockWithoutChilds)
						{
							//Stop Lock-Checking here
							break;
						}

						insideParentLocked = insideParentLocked.ParentTreeNodeItem;
					}

					// If no locked ancestor is found, this falls back to the lock item's type when
					// the lock item itself is locked. Any non-null value then marks the item
					// Locked below.
					if (insideLockedByType == null && LockedByTreeNodeItem != null && LockedByTreeNodeItem.Locked)
					{
						insideLockedByType = LockedByType;
					}

					// Note that LockedByTreeNodeItem starts as the lock item loaded above. It is
					// null only when no lock item was found, and this branch is skipped in that
					// case.
					if (LockedByTreeNodeItem == null)
					{
						insideLockedByType = null;
					}
					else
					{
						LockedByType = m_NodeObjectTypes.GetItem(LockedByTreeNodeItem.ObjectType);
					}

					userIdentityName = vCCUser.GetUserIdentity().FullName;
					// If the parent-lock-node was locked, then the current node is locked
					if (insideLockedByType != null)
					{
						// This only sets Locked; an item already marked Locked stays locked even
						// when no lock is found here.
						item.Locked = true;
						LockedBy = LockedByTreeNodeItem.LockedBy;
					}

					if (String.IsNullOrEmpty(LockedBy))
					{
						LockedBy = m_CurrentMenuData.LockInfoData.LockItem.LockedBy;
					}
					if (item.Locked)
					{
						// Locks are matched by comparing the user's full name with the LockedBy
						// string.
						if (userIdentityName == LockedBy)
						{
							m_CurrentMenuData.LockInfoData.LockItem.LockedByCurrentUser = true;
							m_CurrentMenuData.LockInfoData.TextToDisplay = GetResources.Res("Statusbar.Lock.Status.Text");
							// Unlock display makes CustomizeToolbar show the Unlock button so the
							// holder can release the lock.
							m_CurrentMenuData.LockInfoData.DisplayType = MenuDisplayType.Unlock;
							// Update the lock for the current user
							m_CurrentMenuData.LockInfoData.ButtonEnabled = true;
							item.LockedByCurrentUser = true;
						}
						else
						{
							// DisplayType stays Lock with the button disabled, and the status text
							// names who holds the lock.
							m_CurrentMenuData.LockInfoData.LockItem.LockedByCurrentUser = false;
							m_CurrentMenuData.LockInfoData.TextToDisplay = GetResources.Res("Statusbar.Lock.Status.Text") + GetResources.Res("Statusbar.Lock.By.Text") + LockDb.GetLockDescriptionForItem(m_CurrentMenuData.LockInfoData.LockItem);
							m_CurrentMenuData.MenuNew = false;
							m_CurrentMenuData.MenuEdit = false;
							m_CurrentMenuData.MenuSave = false;
							m_CurrentMenuData.LockInfoData.ButtonEnabled = false;
							item.LockedByCurrentUser = false;
						}
					}
					else
					{
						// An unlocked item offers an enabled Lock button, but New, Edit and Save
						// stay off until the user takes the lock.
						m_CurrentMenuData.LockInfoData.LockItem.LockedByCurrentUser = false;
						m_CurrentMenuData.LockInfoData.TextToDisplay = GetResources.Res("Statusbar.Unlock.Status.Text");
						m_CurrentMenuData.MenuNew = false;
						m_CurrentMenuData.MenuEdit = false;
						m_CurrentMenuData.MenuSave = false;
						m_CurrentMenuData.LockInfoData.ButtonEnabled = true;
						item.LockedByCurrentUser = false;
					}
				}
				else
				{
					// With no lock type or no lock item, the lock button is disabled and the menu
					// flags are left as they are.
					item.LockedByCurrentUser = false;
					m_CurrentMenuData.LockInfoData.ButtonEnabled = false;
				}
			}
			else
			{
				item.LockedByCurrentUser = false;
				m_CurrentMenuData.MenuNew = false;
				m_CurrentMenuData.MenuPaste = false;
				m_CurrentMenuData.MenuEdit = false;
				m_CurrentMenuData.MenuSave = false;
			}

			// When several nodes are selected, Edit needs the current user to hold the lock on
			// every one of them.
			if (m_MultiSelectActive && (int)parentNode.LockObjectType > 0)
			{
				foreach (TreeNode node in SelectedNodes)
				{
					if (!((TreeNodeItem)node.Tag).LockedByCurrentUser)
					{
						m_CurrentMenuData.MenuEdit = false;
						break;
					}
				}
			}
			
			if (m_DetailFormTemplate != null)
			{
				m_CurrentMenuData.MenuPrint = m_DetailFormTemplate.HasTreeNodeItemInterface(typeof(ITabPagePrintable));
			}
			
			// Det if the Import-Button should be displayed
			if (m_DetailFormTemplate != null)
			{
				// Import is offered only while Edit is still allowed. When the form also
				// implements the extensions interface, it decides through ImportButtonEnabled.
				if (m_CurrentMenuData.MenuEdit)
				{
					m_CurrentMenuData.MenuImport = m_DetailFormTemplate.HasTreeNodeItemInterface(typeof(ITabPageImport));
					if (m_CurrentMenuData.MenuImport)
					{
						if (m_DetailFormTemplate.HasTreeNodeItemInterface(typeof(ITabPageImportExtensions)))
						{
							m_CurrentMenuData.MenuImport = m_DetailFormTemplate.ImportButtonEnabled();
						}
					}
				}
				else
				{
					m_CurrentMenuData.MenuImport = false;
				}
			}
			
			// Det if the Export-Button should be displayed
			if (m_DetailFormTemplate != null)
			{
				// Export does not depend on Edit. The extensions interface lets the form veto it
				// through ExportButtonEnabled.
				m_CurrentMenuData.MenuExport = m_DetailFormTemplate.HasTreeNodeItemInterface(typeof(ITabPageExport));
				if (m_CurrentMenuData.MenuExport)
				{
					if (m_DetailFormTemplate.HasTreeNodeItemInterface(typeof(ITabPageExportExtensions)))
					{
						m_CurrentMenuData.MenuExport = m_DetailFormTemplate.ExportButtonEnabled();
					}
				}
			}

			if (m_CurrentMenuData.MenuEdit)
			{
				// Category types are never editable.
				m_CurrentMenuData.MenuEdit = !nodeObjectType.Category;
			}

			if (m_CurrentMenuData.MenuEdit && item.ExtraTag.ToUpper().IndexOf("NOEDIT") > -1 && item.ExtraTag.ToUpper().IndexOf("RELEASED") > -1)
			{
				m_CurrentMenuData.MenuEdit = false;
				m_CurrentMenuData.MenuSave = false;
			}

			// Check security permission: Check if we are allowed to take the Action:
			m_CurrentMenuData.MenuDelete = SecurityAccessor.IsAllowedForSecurityIdent(item.Id, item.ObjectType, "_Delete_");

			// Rename follows Edit, so anything above that disabled Edit also disables Rename;
			// CanRename and NORENAME can then only narrow it.
			m_CurrentMenuData.MenuRename = m_CurrentMenuData.MenuEdit;
			if (m_CurrentMenuData.MenuRename)
			{
				if (!item.CanRename)
				{
					m_CurrentMenuData.MenuRename = false;
				}
			}
			
			if (m_CurrentMenuData.MenuDelete)
			{
				if (item.ExtraTag.ToUpper().IndexOf("NODELETE") > -1)
				{
					m_CurrentMenuData.MenuDelete = false;
				}
			}

			if (m_CurrentMenuData.MenuRename)
			{
				if (item.ExtraTag.ToUpper().IndexOf("NORENAME") > -1)
				{
					m_CurrentMenuData.MenuRename = false;
				}
			}

			m_CurrentMenuData.Released = false;
			if (item.ExtraTag.ToUpper().IndexOf("RELEASED") > -1)
			{
				m_CurrentMenuData.Released = true;
				m_CurrentMenuData.MenuEdit = false;
				// When it's released, then you can't save it
				m_CurrentMenuData.MenuSave = false;
				// This sets Delete back to true for an item whose lock the current user holds,
				// even if the permission check or NODELETE turned it off above.
				if (item.LockedByCurrentUser)
				{
					// But you can still remove it
					m_CurrentMenuData.MenuDelete = true;
				}
			}

			// Later steps override earlier ones, so the order matters.
			if (!SecurityAccessor.IsAllowedForSecurityIdent("BackupRestore") && !SecurityAccessor.IsAllowedForSecurityIdent("ExportImport"))
			{
				// Import and export need at least one of the two permissions.
				m_CurrentMenuData.MenuImport = false;
				m_CurrentMenuData.MenuExport = false;
			}

			if (GetXmlConfiguration.OfflineMode)
			{
				// Offline mode turns these off after all the checks above. Copy is not in the list
				// and is set below, so it can still be enabled offline.
				m_CurrentMenuData.MenuNew = false;
				m_CurrentMenuData.MenuPaste = false;
				m_CurrentMenuData.MenuDelete = false;
				m_CurrentMenuData.MenuRename = false;
				m_CurrentMenuData.MenuEdit = false;
				m_CurrentMenuData.MenuImport = false;
				m_CurrentMenuData.MenuExport = false;
			}

			// Copy needs the edit permission
			if (nodeObjectType.CanCopy)
			{
				// Copy is switched on here, after the offline step; it is never switched off in
				// this method.
				if (SecurityAccessor.IsAllowedForSecurityIdent(item.Id, item.ObjectType, item.ExternalIdentifier, "_Edit_"))
				{
					m_CurrentMenuData.MenuCopy = true;
				}
			}
			if (m_CurrentMenuData.MenuEdit)
			{
				if (nodeObjectType.CanMove)
				{
					// Cut needs Edit to have survived every step above, plus a movable type.
					m_CurrentMenuData.MenuCut = true;
				}
			}
			// An empty category, with no tab pages on the item or on the detail form, has nothing
			// to save.
			if (nodeObjectType.Category && item.TabPageCount == 0 && m_DetailFormTemplate != null && m_DetailFormTemplate.TabPageCount == 0)
			{
				// It's empty and ?only category? -> not writeable
				m_CurrentMenuData.MenuSave = false;
			}
			m_CurrentMenuData.MenuSinglePermission = nodeObjectType.SinglePermission;

			// The clipboard is read only while New is enabled. Paste is set from the clipboard
			// only when the first copied item's type is an
			// allowed, creatable child of the selected node's type.
			if (m_CurrentMenuData.MenuNew)
			{
				try
				{
					// Any exception while reading the clipboard is swallowed and leaves Paste
					// unchanged. An empty copied list throws on items[0] and ends up in the same
					// catch.
					IDataObject data = Clipboard.GetDataObject();
					if (data != null)
					{
						if (data.GetDataPresent(typeof(List<TreeNodeItem>)))
						{
							List<TreeNodeItem> items = (List<TreeNodeItem>)data.GetData(typeof(List<TreeNodeItem>));
							if (items == null)
							{
								vCCException.LogError(vCCExceptionType.WarningException, vCCExceptionSource.BackendException, "Error desirialize TreeNodeItem", "The TreeNodeItem could not be desiralized", true);
							}
							else
							{
								foreach (ChildNodeObjectType oneChildItem in parentNode.AllowedDataItems)
								{
									if (oneChildItem.ChildObjectType == items[0].ObjectType)
									{
										if (!oneChildItem.ShowItemsOnly)
										{
											m_CurrentMenuData.MenuPaste = true;
										}
									}
								}
							}
						}
					}
				}
				catch (Exception)
				{
				}
			}

			// Multi-selection turns off every action that works on one item; only Delete, Copy,
			// Cut and Paste are worked out again below.
			if (m_MultiSelectActive)
			{
				m_CurrentMenuData.MenuPrint = false;
				m_CurrentMenuData.MenuImport = false;
				m_CurrentMenuData.MenuExport = false;
				m_CurrentMenuData.MenuHistory = false;
				m_CurrentMenuData.MenuRename = false;
				m_CurrentMenuData.MenuEdit = false;
				// What to do on multiselect:
				m_CurrentMenuData.MenuNew = false;
				m_CurrentMenuData.MenuSave = false;

				bool deleteIsAllreadyDisabled = false;
				// A RELEASED item anywhere in the selection blocks Cut below. With a lockable
				// type, any node not locked by the current user disables Delete, and a node locked
				// by someone else hides the lock button.
				foreach (TreeNode node in m_coll)
				{
					TreeNodeItem selectedItem = (TreeNodeItem)node.Tag;
					if (selectedItem.ExtraTag.IndexOf("RELEASED") > -1)
					{
						deleteIsAllreadyDisabled = true;
					}
					if ((int)parentNode.LockObjectType > 0)
					{
						if (!selectedItem.LockedByCurrentUser)
						{
							// only allowed if lock is possible and current user has the lock
							m_CurrentMenuData.MenuDelete = false;
						}
						// Check if nothing should be changed
						if (selectedItem.Locked && !selectedItem.LockedByCurrentUser)
						{
							// And somebody else has the lock
							m_CurrentMenuData.LockInfoData.ButtonEnabled = false;
							m_CurrentMenuData.LockInfoData.TextToDisplay = String.Empty;
							m_CurrentMenuData.LockInfoData.DisplayType = MenuDisplayType.Nothing;
						}
					}
				}

				if (nodeObjectType.CanCopy)
				{
					if (SecurityAccessor.IsAllowedForSecurityIdent(item.Id, item.ObjectType, item.ExternalIdentifier, "_Edit_"))
					{
						m_CurrentMenuData.MenuCopy = true;
					}
				}

				// Cut in multi-selection needs Delete to still be allowed, a movable type and no
				// released node.
				if (m_CurrentMenuData.MenuDelete)
				{
					if (nodeObjectType.CanMove)
					{
						if (!deleteIsAllreadyDisabled)
						{
							m_CurrentMenuData.MenuCut = true;
						}
					}
				}
				// Paste is kept only when exactly one node is in the collection.
				if (m_coll.Count != 1)
				{
					m_CurrentMenuData.MenuPaste = false;
				}
			}
			
			return m_CurrentMenuData;
		}

		/// <summary>
		/// Uses the current loaded data and colors the toolbar
		/// </summary>
		public void CustomizeToolbar()
		{
			this.CustomizeToolbar(false);
		}

		private void CustomizeToolbar(bool lockStatusChanged)
		{
            // Nothing is refreshed while items are created silently or when no node is selected.
            if (CreateItemSilent) return;
			if(FirstSelectedNode == null)
			{
				return;
			}
			RefreshObjectMenuState();
			
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Delete, m_CurrentMenuData.MenuDelete, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Rename, m_CurrentMenuData.MenuRename, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Cut, m_CurrentMenuData.MenuCut, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Copy, m_CurrentMenuData.MenuCopy, null);

			List<ListOfValues> lovs = CreateNewContextMenu();
			// With no entries for the New menu, Paste is forced off even if the clipboard allowed
			// it.
			if (lovs.Count == 0)
			{
				// Force disable
				m_CurrentMenuData.MenuPaste = false;
			}
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Paste, m_CurrentMenuData.MenuPaste, null);

			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.New, m_CurrentMenuData.MenuNew, lovs);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Import, m_CurrentMenuData.MenuImport, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Print, m_CurrentMenuData.MenuPrint, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Permissions, m_CurrentMenuData.MenuSinglePermission, null);

			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Save, m_CurrentMenuData.MenuSave, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.History, m_CurrentMenuData.MenuHistory, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Print, m_CurrentMenuData.MenuPrint, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Export, m_CurrentMenuData.MenuExport, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Import, m_CurrentMenuData.MenuImport, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.RefreshView, !m_MultiSelectActive, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.RefreshObject, !m_MultiSelectActive, null);
			m_ToolbarCaller.CustomizeToolbar(ToolbarItems.ExpertMode, !m_MultiSelectActive, null);

			// Finally customize the Lock-Function
			if ((this.m_MultiSelectActive == false) && (this.m_DetailFormTemplate != null))
			{
				// With a single selection, the detail form gets the Save flag as its lock status,
				// along with whether the lock status just changed.
				this.m_DetailFormTemplate.SetLockStatus(m_CurrentMenuData.MenuSave, lockStatusChanged);
			}
			// Any display type other than Lock, including Nothing, is sent to the Unlock toolbar
			// item.
			if (m_CurrentMenuData.LockInfoData.DisplayType == MenuDisplayType.Lock)
			{
				m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Lock, m_CurrentMenuData.LockInfoData.ButtonEnabled, m_CurrentMenuData.LockInfoData);
			}
			else
			{
				m_ToolbarCaller.CustomizeToolbar(ToolbarItems.Unlock, m_CurrentMenuData.LockInfoData.ButtonEnabled, m_CurrentMenuData.LockInfoData);
			}
		}

		private void SetExtendedImageId(TreeNodeItem item, NodeObjectType nodeObjectType, int imageId)
		{
			// The database is written only when the id actually changes.
			if (item.ExtendedImageId != imageId)
			{
				item.ExtendedImageId = imageId;
				// Save to the database
				DataItemsDb.UpdateDataItemImageId(item.Id, imageId);
			}
			// Id 0 means no extended image; the icon then comes from the registered type of the
			// item, not from the nodeObjectType argument.
			if (item.ExtendedImageId == 0)
			{
				item.TreeNode.ImageIndex = m_NodeObjectTypes.GetItem(item.ObjectType).ImageIndex;
				item.TreeNode.SelectedImageIndex = item.TreeNode.ImageIndex;
			}
			else
			{
				if (nodeObjectType.ExtendedImageIndex != null)
				{
					// Extended images are keyed by the id as a string. Example: id 3 looks up "3";
					// a missing key or a null map falls back to the type's ImageIndex.
					// SelectedImageIndex is always set to match, so selecting the node does not
					// change its icon.
					if (nodeObjectType.ExtendedImageIndex.ContainsKey(item.ExtendedImageId.ToString()))
					{
						item.TreeNode.ImageIndex = nodeObjectType.ExtendedImageIndex[item.ExtendedImageId.ToString()];
						item.TreeNode.SelectedImageIndex = item.TreeNode.ImageIndex;
					}
					else
					{
						item.TreeNode.ImageIndex = nodeObjectType.ImageIndex;
						item.TreeNode.SelectedImageIndex = item.TreeNode.ImageIndex;
					}
				}
				else
				{
					item.TreeNode.ImageIndex = nodeObjectType.ImageIndex;
					item.TreeNode.SelectedImageIndex = item.TreeNode.ImageIndex;
				}
			}
		}
	}
}
