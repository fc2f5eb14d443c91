using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using prileno.CommonLib.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Factory;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Modules;

namespace prileno.vCCDesktopFrontend.Controls
{
	public partial class TopicTreeViewControl : UserControl, ITopicTreeView
	{

		#region Tree methods

		/// <summary>
		/// Move the nodes to the new parent (node over)
		/// </summary>
		/// <param name="nodesFrom"></param>
		/// <param name="nodeOver"></param>
		private void MoveTreeNode(List<TreeNodeItem> nodesFrom, TreeNode nodeOver)
		{
			try
			{
				TreeNode firstTreeNode = null;

				bool newDataGiven = false;

				ICustomNewDialog newdialog = null;
				NewDialogData newData = null;
				ArrayList arrTabPageTypes = null;

				// These are cleared at the start of every move, so a result stored during an
				// earlier move does not apply to this one.
				m_MoveDeleteTabsLastDialogResult = DialogResult.None;
				m_MoveNeedRoleLastDialogResult = DialogResult.None;
				m_SameTypeDifferentTemplateDialogResult = DialogResult.None;

				m_MoveNodesActive = true;

				// Paired with ResumeLayout in the finally block, which also runs on every early
				// return and on exceptions.
				m_treeViewDataItems.SuspendLayout();


				// check old item, tabpage modified
				if (!m_MultiSelectActive && !SaveTreeNodeItem(false, false))
					return;

				// This turns false after the first tab page removal, so only that removal passes
				// true to TreeNodeItemDeleteTabPages.
				bool moveOldTabsFromOldNodeToParent = true;

				foreach (TreeNodeItem item in nodesFrom)
				{
					TreeNode nodeMoved = item.TreeNode;
					// The old parent is captured before the move, because the cancel paths need it
					// to put the node back.
					TreeNode nodeMovedFrom = item.TreeNode.Parent;

					if (firstTreeNode == null)
						firstTreeNode = nodeMoved;

					TreeNodeItem nodeOverTreeNodeItem = (TreeNodeItem)nodeOver.Tag;
					TreeNodeItem nodeMovedFromTreeNodeItem = (TreeNodeItem)nodeMovedFrom.Tag;

					NodeObjectType nodeItemType = m_NodeObjectTypes.GetItem(item.ObjectType);

					// Check if nodeMoved is already parent or subnode of nodeOver
					if (item.ParentId == nodeOverTreeNodeItem.Id)
						// already subnode
						return;


					// The move ends at the first item that fails a check. Items earlier in
					// nodesFrom stay moved, later ones are not tried, and the first-node selection
					// below is skipped. The finally block still resumes layout and clears the
					// flags.
					List<ITreeNodeItem> colNodeOverParents = TreeNodeHelper.GetParentTreeNodes(ObjectTypes.None, nodeOverTreeNodeItem, false);
					foreach (ITreeNodeItem parentTreeNodeItem in colNodeOverParents)
					{
						if (parentTreeNodeItem.Id == item.Id)
							// already parent
							return;
					}

					// Such a type may only move within its nearest ancestor of the given type. For
					// example, if the item sits under ancestor 7 and the target sits under
					// ancestor 9, the user is warned and the move stops.
					if (nodeItemType.MoveOnlyInsideObjectType != ObjectTypes.None)
					{

						ITreeNodeItem oldTreeNodeItem = TreeNodeHelper.GetParentTreeNodeItemByType(nodeItemType.MoveOnlyInsideObjectType, item, true);
						int oldItemId = oldTreeNodeItem.Id;

						int newId = TreeNodeHelper.GetParentTreeNodeItemByType(nodeItemType.MoveOnlyInsideObjectType, nodeOverTreeNodeItem, true).Id;

						if (oldItemId != newId)
						{
							MessageBox.Show(this, string.Format(GetResources.Res("TopicTreeViewControl.MoveOnlyInsideParent.Text"), oldTreeNodeItem.Text),
								ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Warning);

							return;
						}
					}

					// Check if the new treeNodeItem TextRules are validated against the rules
					if (CheckItemTextRules(item, item.Text, (ITreeNodeItem)nodeOverTreeNodeItem.TreeNode.Tag, true, false, nodesFrom.Count > 1 ? true : false) != ValidateResults.OK)
						return;

					// Check if current given nodeItem can be deleted
					DetailFormObject detailTemplate = new DetailFormObject(nodeItemType, item, this, m_TreeNodeHelper, m_NodeObjectTypes);

					// When the template refuses the move, only this item is skipped and the loop
					// goes on with the next one. The other failed checks end the whole move.
					if (detailTemplate.IsMoveAllowed(nodeOverTreeNodeItem))
					{
						// check if the new treeNodeItem is already used as a child in a parent treenode ...
						// we need these values for modal dynamic extended dialog
						NodeObjectType objectTypeFrom = m_NodeObjectTypes.GetItem(item.ParentTreeNodeItem.ObjectType);
						NodeObjectType objectTypeTo = GetTreeNodeType(nodeOver);

						bool noTabPageSelectDialog = false;

						ArrayList arrCurrentTabPages = null;

						// This may fill arrCurrentTabPages through the ref argument; that list is
						// handed to ItemMoved later. If it returns false, the move stops before
						// this item is changed.
						if (!CheckIdenticalTabPagesForDataItem(ref arrCurrentTabPages, objectTypeFrom, item, objectTypeTo, nodeOverTreeNodeItem))
							return;


						// move it
						item.ParentId = nodeOverTreeNodeItem.Id;
						// The tree node and the ChildTreeNodeItems lists are changed as a pair, so
						// the view and the item model agree. Both cancel paths below undo the same
						// four steps in reverse.
						item.ParentTreeNodeItem = nodeOverTreeNodeItem;

						nodeMoved.Remove();
						nodeMovedFromTreeNodeItem.ChildTreeNodeItems.Remove(item);

						nodeOver.Nodes.Add(nodeMoved);
						nodeOverTreeNodeItem.ChildTreeNodeItems.Add(item);

						nodeOver.Expand();


						// and update the database
						if (!nodeItemType.DynamicDataItems)
						{
							DataItemsDb.UpdateDataItem(item);
						}
						else
						{
							// use custom dynamic item change
							// update also on parent change
							// set taskview parent item
							ModuleAccessor.UpdateDynamicDataItem(nodeItemType, item);
						}

						// Only Order and CustomItemImage items go through tab page reconciliation.
						// Every other type goes straight to ItemMoved in the else branch.
						if (nodeItemType.ObjectType == ObjectTypes.Order || 
							nodeItemType.ObjectType == ObjectTypes.CustomItemImage)   // === 05.10.2006 ===
						{
							// Check tabpages for extended dialog update,
							//		fire RemoveTabPages
							bool findDynamicTemplateTabPage = false;

							List<ExtendedTabPageParameter> listRemoveTabPages = new List<ExtendedTabPageParameter>();
							List<TabPageTypes> listAddTabPages = new List<TabPageTypes>();

							foreach (TabPageType tabPageType in detailTemplate.TabPageTypes)
							{
								if (tabPageType.ExtendedType != TabPageExtendedTypes.None)
									findDynamicTemplateTabPage = true;
							}

							if (!findDynamicTemplateTabPage)
								noTabPageSelectDialog = true;


							if (findDynamicTemplateTabPage)
							{
								// remove old ref. tabpages and add new, by changedialog
								// check new and old reference tabpages

								// check old tabpages for reference tabpages
								detailTemplate = new DetailFormObject(objectTypeFrom, nodeMovedFromTreeNodeItem, this, m_TreeNodeHelper, m_NodeObjectTypes);

								// This compares the extended tab page types of the old parent with
								// those of the new parent. An old one missing from the new list
								// goes to the remove list, and a new one missing from the old list
								// goes to the add list. For example, old {A,B} and new {B,C}
								// remove A and add C.
								arrTabPageTypes = (ArrayList)detailTemplate.TabPageTypes.Clone();

								detailTemplate = null;


								// check new tabpages for reference tabpages
								detailTemplate = new DetailFormObject(objectTypeTo, nodeOverTreeNodeItem, this, m_TreeNodeHelper, m_NodeObjectTypes);

								ArrayList arrNewTabPageTypes = (ArrayList)detailTemplate.TabPageTypes.Clone();


								// find  extended tabpages to remove
								foreach (TabPageType old in arrTabPageTypes)
								{
									if (old.ExtendedType != TabPageExtendedTypes.None)
									{
										bool remove = false;

										foreach (TabPageType newType in arrNewTabPageTypes)
										{
											if (old.Id == newType.Id)
											{
												remove = true;
												break;
											}
										}

										if (!remove)
											listRemoveTabPages.Add(new ExtendedTabPageParameter(GetServerDeployTabByFarmTab(old.Id)));
									}
								}


								// find extended tabpages to add

								foreach (TabPageType newType in arrNewTabPageTypes)
								{
									if (newType.ExtendedType != TabPageExtendedTypes.None)
									{
										bool add = false;

										foreach (TabPageType old in arrTabPageTypes)
										{
											if (newType.Id == old.Id)
											{
												add = true;
												break;
											}
										}

										if (!add)
											listAddTabPages.Add(GetServerDeployTabByFarmTab(newType.Id));
									}
								}

								// The flag is cleared only when something must change. If extended
								// types exist but both lists are empty, the whole dialog block
								// below is skipped.
								if ((listAddTabPages.Count > 0) || (listRemoveTabPages.Count > 0))
								{
									// tabpages for update found
									findDynamicTemplateTabPage = false;
								}
							}


							// This is entered when the item type has no extended tab pages, or
							// when tab pages have to be added or removed. The license is checked
							// only in the first case.
							if (!findDynamicTemplateTabPage)
							{
								// check license
								if (noTabPageSelectDialog && !CheckNewTreeNodeForValidLicense(nodeItemType.ObjectType))
								{
									// cancel move item
									m_LoadDetailForm = true;

									// move it back
									item.ParentId = nodeMovedFromTreeNodeItem.Id;
									item.ParentTreeNodeItem = nodeMovedFromTreeNodeItem;

									nodeMoved.Remove();
									nodeOverTreeNodeItem.ChildTreeNodeItems.Remove(item);

									nodeMovedFrom.Nodes.Add(nodeMoved);
									nodeMovedFromTreeNodeItem.ChildTreeNodeItems.Add(item);

									nodeMovedFrom.Expand();

									// restore the old parent in the database
									if (!nodeItemType.DynamicDataItems)
										DataItemsDb.UpdateDataItem(item);
									else
										ModuleAccessor.UpdateDynamicDataItem(nodeItemType, item);


									// reload oldthis
									return;
								}
								else
								{
									if (!string.IsNullOrEmpty(nodeItemType.CustomNewDialogClass))
									{
										DialogResult newDialogResult;

										// if changing nodeItem multiselect is true, newData already generated
										if (newDataGiven)
										{
											newDialogResult = DialogResult.OK;
										}
										else
										{
											// load from assembly, see extended newdialogs
											Assembly customAssembly = Assembly.LoadFrom(nodeItemType.CustomNewDialogAssembly);

											object form = customAssembly.CreateInstance(nodeItemType.CustomNewDialogClass, true);

											newdialog = (ICustomNewDialog)form;

											#region init datacontexts

											// pass parent nodeItem type and object
											newdialog.NodeObjectType = nodeItemType;

											// set delegate
											newdialog.ValidateNewData = new ValidateNewData(PreValidateNewData);

											// used for createitem, validatedata
											newdialog.CurrentTreeNodeItem = item;

											// set subtype change for nodeobjecttype order
											if (form is ICustomNewDialogChangeSubType)
												// set subtype change property
												((ICustomNewDialogChangeSubType)form).ChangeSubType = true;

											if (form is ICustomNewDialogChangeDeployment)
												// set deployment change property
												((ICustomNewDialogChangeDeployment)form).ChangeDeployment = true;

											// init and load given custom dialog type or throw exception
											Type dialogFormType = customAssembly.GetType(nodeItemType.CustomNewDialogClass, true);

											// start
											newDialogResult = newdialog.StartDialog();

											#endregion

										}


										if (newDialogResult == DialogResult.OK)
										{
											if (!newDataGiven)
											{
												// preload changes
												newData = newdialog.NewData;
											}

											// Set only after OK, so a cancelled dialog is shown
											// again for the next item. A cancel also ends the
											// whole move through the return below.
											newDataGiven = true;

											// === 31.07.2006 === created after validating with dynamic objects
											SetExtendedImageId(item, nodeItemType, newData.ExtendedImageId);
										}

										if (newDialogResult == DialogResult.OK)
										{
											
											// === 23.11.2006 === if extended dialog has tabpages, process it 
											// add task build tabpages
											List<ExtendedTabPageParameter> listExtTabPages = new List<ExtendedTabPageParameter>();

											// Each tab page is looked up first among the Order tab
											// pages and then among the CustomItemContent ones.
											// Only dynamic matches are inserted.
											ArrayList arrCustomItemTypes = ModuleAccessor.GetObjectTypeTabPages(ObjectTypes.Order);
											ArrayList arrCustomItemImageTypes = ModuleAccessor.GetObjectTypeTabPages(ObjectTypes.CustomItemContent);

											foreach (object newTab in newData.TabPages) 
											{
												ExtendedTabPageParameter extTab;

												if (newTab is ExtendedTabPageParameter)
													extTab = (ExtendedTabPageParameter)newTab;
												else
													extTab = new ExtendedTabPageParameter((TabPageTypes)newTab);

												// if normal tabpage type not included to object type,
												// try dynamic tabpages
												TabPageType tabPageFound = ModuleAccessor.GetTabPageTypeFromArrayList(arrCustomItemTypes, extTab);
												if (tabPageFound == null)
													tabPageFound = ModuleAccessor.GetTabPageTypeFromArrayList(arrCustomItemImageTypes, extTab);

												if (tabPageFound != null && tabPageFound.IsDynamic)
												{
													bool insertnow = true;

													// check for duplicated req. subtype tabpage !
													if (extTab.TabPageType == TabPageTypes.GeneralCustomItemText ||
														extTab.TabPageType == TabPageTypes.GeneralCustomItemImage)
													{
														// detailTemplate here belongs to the new parent when
														// extended types were compared above, and to the
														// item itself otherwise.
														foreach (TabPageType type in detailTemplate.TabPageTypes)
														{
															if (type.Id == extTab.TabPageType)
																// don't insert now
																insertnow = false;
														}
													}

													if (insertnow)
													{
														// use as additional parameter for tabpage insert
														listExtTabPages.Add(extTab);
														DataItemsDb.InsertDataItemTabPage(item.Id, extTab.TabPageType, extTab.TemplateId,
															extTab.VersionId, extTab.RoleId);
													}
												}
											}


											// === 12.07.2006 ===, search for potential dynamic parent tabpage, with incoming params-
											//	TabPageTypes.EditCustomItemImageData

											// find dynamic types
											bool findCandidates = false;
											foreach (TabPageType type in arrCustomItemTypes)
											{
												// === 12.07.2006 === candidates, tabpages with parent, TKGEN-00250
												if (type.IsDynamic && type.DynamicParents.Count > 0)
												{
													// find candidates
													findCandidates = true;
												}


												if (type.IsDynamic && type.DependentExtendedTypes.Count > 0)
												{
													ExtendedTabPageParameter par = new ExtendedTabPageParameter(type.Id, type.TemplateId, type.VersionId, type.RoleId);

													if (!listExtTabPages.Contains(par))
													{

														bool attach = true;

														// only attach tabpage, if cotable template isn't given
														// used for 'DataItems.Template' service tabpage
														if (type.Id == TabPageTypes.EditCustomItemData && arrTabPageTypes != null)
														{
															foreach (TabPageType currentType in arrTabPageTypes)
															{
																if (currentType.Id == TabPageTypes.SelectCustomItemGrid)
																{
																	attach = false;
																	break;
																}
															}
														}

														if (attach)
															// do it for image & text
															listExtTabPages.Add(par);
													}
												}
											}




											// === 12.07.2006 ===, remove tabpage(s) if specified,  TKGEN-00303

											if (listRemoveTabPages.Count > 0)
											{
												// remove referenced tabpages from db
												foreach (ExtendedTabPageParameter tabType in listRemoveTabPages)
												{
													DataItemsDb.RemoveDataItemTabPage(item.Id, tabType.TabPageType);
												}

												// The second argument is true only for the first
												// item that removes tab pages in this move.
												detailTemplate.TreeNodeItemDeleteTabPages(listRemoveTabPages, moveOldTabsFromOldNodeToParent);
												moveOldTabsFromOldNodeToParent = false;
											}


											if (listAddTabPages.Count > 0)
											{
												// insert tabpages to db
												foreach (TabPageTypes type in listAddTabPages)
												{
													DataItemsDb.InsertDataItemTabPage(item.Id, type);

													listExtTabPages.Add(new ExtendedTabPageParameter(type));
												}
											}



											// === 12.07.2006 === call dynamic ItemDataObject
											// candidate findings, search data items tabpages,
											// set task tabpages, fire subtype add !

											if (findCandidates == true)
											{
												// === 12.07.2006 === search for dynamic parent type tabpages in all data items tabpages
												System.Collections.Generic.List<TabPageTypes> dataItemTabs = DataItemsDb.SelectAllDataItemTabPages(nodeOverTreeNodeItem.Id);

												foreach (TabPageType childType in arrCustomItemTypes)
												{
													foreach (TabPageTypes dynamicItemParent in dataItemTabs)
													{
														// if selected data item tabpage found
														foreach (TabPageTypes candidateParent in childType.DynamicParents)
														{
															if (candidateParent == dynamicItemParent)
															{
																// found candidates, add dynamic types
																// check dbinsert-> on false triggertabpage does not exists -> add to extended parent type list
																if (!DataItemsDb.InsertDataItemTabPage(item.Id, childType.Id))
																{
																	// tabpage already according listExtTabPages
																	listExtTabPages.Add(new ExtendedTabPageParameter(childType.Id));
																}

																// break inner dynamic tabpage dependency check
																break;
															}
														}
													}

												}
											}




											// === 12.07.2006 === update subtype order with changed new extension object given

											// call dynamic itemdataobject
											detailTemplate = new DetailFormObject(nodeItemType, item, this, m_TreeNodeHelper, m_NodeObjectTypes);

											// The OrderType page is always passed for preload,
											// whatever the dialog returned.
											List<ExtendedTabPageParameter> preLoadTab = new List<ExtendedTabPageParameter>();
											preLoadTab.Add(new ExtendedTabPageParameter(TabPageTypes.OrderType));

											detailTemplate.TreeNodeItemUpdateSubType(item, newData.NewExtensionObject, preLoadTab, listExtTabPages);

											detailTemplate = null;


										}
										else
										{
											// cancel move item
											m_LoadDetailForm = true;

											// move it back
											item.ParentId = nodeMovedFromTreeNodeItem.Id;
											item.ParentTreeNodeItem = nodeMovedFromTreeNodeItem;

											nodeMoved.Remove();
											nodeOverTreeNodeItem.ChildTreeNodeItems.Remove(item);

											nodeMovedFrom.Nodes.Add(nodeMoved);
											nodeMovedFromTreeNodeItem.ChildTreeNodeItems.Add(item);

											nodeMovedFrom.Expand();

											// restore the old parent in the database
											if (!nodeItemType.DynamicDataItems)
												DataItemsDb.UpdateDataItem(item);
											else
												ModuleAccessor.UpdateDynamicDataItem(nodeItemType, item);


											// reload oldthis
											return;
										}
									}
								}
							}


							// reload old item
							detailTemplate = new DetailFormObject(nodeItemType, item, this, m_TreeNodeHelper, m_NodeObjectTypes);

							// get referenced tabpages for unlock
							foreach (object tabpage in detailTemplate.TabPages)
							{
								// Only the first tab page of the three reference types is
								// collected; the loop stops there even when arrCurrentTabPages is
								// null.
								if (tabpage is ITabPageBase)
								{
									TabPageTypes tabPageTypeId = ((ITabPageBase)tabpage).TabPageData.TabPageType.Id;

									if (tabPageTypeId == TabPageTypes.OrderType ||
										tabPageTypeId == TabPageTypes.ReferencedItem ||
										tabPageTypeId == TabPageTypes.GeneralCustomItemReference)
									{
										if (arrCurrentTabPages != null)
											arrCurrentTabPages.Add(tabpage);

										break;
									}
								}
							}


							detailTemplate.ItemMoved(nodeMovedFromTreeNodeItem, arrCurrentTabPages);


							// === 06.09.2006 === update lock, new parent nodeItemId !
							LockDb.UnlockItem(item.Id, 0, string.Empty);

						}
						else
						{
							detailTemplate = new DetailFormObject(nodeItemType, item, this, m_TreeNodeHelper, m_NodeObjectTypes);

							detailTemplate.ItemMoved(nodeMovedFromTreeNodeItem, arrCurrentTabPages);
						}

						m_LoadDetailForm = true;


						// try to prevent old loaded template attribute from extended dialogs
						detailTemplate = null;
						// === 09.03.2006 === new detailform, ignore old template after move !
						m_DetailFormTemplate = null;


						m_LastSelectedTreeNode = null;
						m_LastSelectedTabPageTypes = null;


						// write change log
						if (!nodeItemType.DynamicDataItems)
							ChangeLogAccessor.ChangeLog.InsertChangeLog(item.Id, m_Topic.TopicType, ModuleTypes.None, ChangeLogActions.Move,
								"ChangeLogActions.TreeView.Move2", "@@@@" + ((int)item.ObjectType).ToString() + "|" +
								item.Text + "|" + nodeMovedFromTreeNodeItem.Text + "|" + nodeOverTreeNodeItem.Text);
						else
							ChangeLogAccessor.ChangeLog.InsertChangeLog(item.Id, item.Text, (int)item.ObjectType, item.ExternalIdentifier,
								m_Topic.TopicType, ModuleTypes.None, ChangeLogActions.Move,
								"ChangeLogActions.TreeView.Move2", "@@@@" + ((int)item.ObjectType).ToString() + "|" +
								item.Text + "|" + nodeMovedFromTreeNodeItem.Text + "|" + nodeOverTreeNodeItem.Text);
					}

				}


				// set first selected node
				FirstSelectedNode = firstTreeNode;

				// Expects at least one item in nodesFrom; the first one is selected and scrolled
				// into view.
				FirstSelectedNode.EnsureVisible();


				if (m_DetailFormTemplate != null)
					m_DetailFormTemplate.DeleteComplete();
			}
			catch (Exception ex)
			{
				// Errors are logged and not rethrown. Items moved before the failure stay moved.
				vCCException.LogError(vCCExceptionType.General, ex, vCCExceptionSource.DataBase, GetResources.ResError("MessageBox.Error.MoveException.Text"), true);
			}
			finally
			{
				m_treeViewDataItems.ResumeLayout();

				m_LoadDetailForm = true;

				m_MoveNodesActive = false;
			}
		}

		private void m_treeViewDataItems_DragDrop(object sender, DragEventArgs e)
		{
			TreeNode nodeMoved = GetLastClickedTreeNode();
			TreeNode nodeOver = GetTreeNodeAtMousePointer();

			List<TreeNodeItem> nodesMoving = new List<TreeNodeItem>();
			// With multi-select, every node in m_coll is moved and the last clicked node is
			// ignored.
			if (m_MultiSelectActive)
			{
				// multiple nodes paste, add to drag drop array
				foreach (TreeNode node in m_coll)
				{
					nodesMoving.Add((TreeNodeItem)node.Tag);

					// don't switch select mode at cut,
					//	switch if paste called
					AddItemsToCutCopyList(false);
				}
			}
			else
			{
				nodesMoving.Add((TreeNodeItem)nodeMoved.Tag);
			}

			MoveTreeNode(nodesMoving, nodeOver);
		}

		private void m_treeViewDataItems_DragOver(object sender, DragEventArgs e)
		{
			TreeNode nodeMoved;

			try
			{
				// A drag whose data is not a single TreeNode throws here and is ignored, for
				// example a multi-node drag.
				nodeMoved = (TreeNode)e.Data.GetData(typeof(TreeNode));
				TreeNodeItem nodeMovedNodeItem = (TreeNodeItem)nodeMoved.Tag;
			}
			catch (Exception)
			{
				// e.g. multiple selected node start dragging
				return;
			}

			Point coordinates = TreeViewDataItems.PointToClient(Cursor.Position);

			// Within 20 pixels of the bottom, the tree gets this message with argument 1; within
			// 20 pixels of the top, with argument 0.
			if (coordinates.Y + 20f > TreeViewDataItems.Height)
				SendMessage(TreeViewDataItems.Handle, 0x115, 1, 0);
			else if (coordinates.Y < TreeViewDataItems.Top + 20f)
				SendMessage(TreeViewDataItems.Handle, 0x115, 0, 0);

			// The drop stays refused unless one of the allowed child rules below sets Move. Every
			// return leaves it at None.
			e.Effect = DragDropEffects.None;

			TreeNode nodeOver = GetTreeNodeAtMousePointer();
			TreeNode oldNode = GetLastClickedTreeNode();

			// A node can never be dropped on itself. The checks use the last clicked node's type,
			// even during multi-select.
			if (nodeOver != oldNode)
			{

				NodeObjectType nodeOverType = GetTreeNodeType(nodeOver);
				NodeObjectType nodeMovedType = GetTreeNodeType(oldNode);

				foreach (ChildNodeObjectType item in nodeOverType.AllowedDataItems)
				{
					if (item.ChildObjectType == nodeMovedType.ObjectType)
					{
						// nodeOver has forbidden childs
						if (item.ShowItemsOnly)
							return;

						if (nodeMovedType.MoveOnlyInsideObjectType != ObjectTypes.None)
						{
							TreeNodeItem oldTreeNodeItem = (TreeNodeItem)oldNode.Tag;

							int oldId = TreeNodeHelper.GetParentTreeNodeItemByType(nodeMovedType.MoveOnlyInsideObjectType, oldTreeNodeItem, true).Id;

							int newId = TreeNodeHelper.GetParentTreeNodeItemByType(nodeMovedType.MoveOnlyInsideObjectType,
								((TreeNodeItem)nodeOver.Tag), true).Id;

							if (oldId != newId)
								return;
						}

						// DisplayType Lock: drop only on dataitem locked by current user
						if (nodeOverType.LockObjectType > 0)
						{
							TreeNodeItem nodeOverTreeNodeItem = (TreeNodeItem)nodeOver.Tag;
							// On lockable targets, dropping is only allowed on items locked by the
							// current user.
							if (!nodeOverTreeNodeItem.LockedByCurrentUser)
								return;
						}

						// drag is allowed, show please drop it icon
						e.Effect = DragDropEffects.Move;
					}
				}
			}
		}

		private void m_treeViewDataItems_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left || e.Button == MouseButtons.Right)
			{
				m_LastClickedTreeNode = GetTreeNodeAtMousePointer();

				// got multiselect mousedown
				if (e.Button == MouseButtons.Left &&
					m_MultiSelectActive && m_LastClickedTreeNode != null &&
					m_coll.Contains(m_LastClickedTreeNode))
				{
					// dodragdrop event on treeview mouseup, 
					// disables selection of all others multiple selected nodes
					m_MouseDownOnMultiSelect = true;
				}

				// set first selected node
				if (m_LastClickedTreeNode == FirstSelectedNode)
				{
					// allow label changes
					m_LabelEdit = true;
				}
				else
				{
					if (m_LastClickedTreeNode != null)
					{
						FirstSelectedNode = m_LastClickedTreeNode;
						m_LabelEdit = false;
					}
				}
			}
		}

		private void m_treeViewDataItems_MouseUp(object sender, MouseEventArgs e)
		{
			// empty, right and multiselect clicked
			if (m_MouseDownOnMultiSelect == true)
			{
				// m_MouseDownOnMultiSelect, no dodragdrop fired,
				//		normal clicked right/multi

				// set only mouse clicked node
				SwitchMultiSelectMode(false);
			}

			// Always cleared, so the flag never lasts beyond one click.
			m_MouseDownOnMultiSelect = false;

		}


		private void m_treeViewDataItems_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
		{
			// Label is null when the text was not changed. A failed save cancels the edit and
			// keeps the old text.
			if (!e.CancelEdit && e.Label != null)
			{
				if (!SaveTreeNodeLabel(e.Label))
					e.CancelEdit = true;
			}

			TreeNodeItem nodeItem = (TreeNodeItem)FirstSelectedNode.Tag;
			NodeObjectType nodeItemType = m_NodeObjectTypes.GetItem(nodeItem.ObjectType);

			if (nodeItemType.LoadChildsOnSelect == true && nodeItem.Initialized == false)
			{
				string addString = GetResources.Res("TreeNodeHelper.TreeNode.NotInitialized.Text");

				// BeforeLabelEdit strips the not-initialized marker, so it is added back here. The
				// IndexOf check keeps it from appearing twice.
				if (FirstSelectedNode.Text.IndexOf(addString) < 0)
					FirstSelectedNode.Text = FirstSelectedNode.Text + GetResources.Res("TreeNodeHelper.TreeNode.NotInitialized.Text");
			}
		}

		private void m_treeViewDataItems_ItemDrag(object sender, ItemDragEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				if (m_MultiSelectActive)
				{
					// Dragging a multi-selection needs the cut right, while a single node needs
					// the edit right and must be the first selected node.
					if (GetTreeNodeType(FirstSelectedNode).CanMove && m_CurrentMenuData.MenuCut)
					{
						// allow it only one time
						this.DoDragDrop(e.Item, DragDropEffects.Move);
					}
				}
				else
				{
					// only dragdrop, if coming from lastclicked node
					if (GetLastClickedTreeNode() != FirstSelectedNode)
						return;

					if (GetTreeNodeType(GetLastClickedTreeNode()).CanMove && m_CurrentMenuData.MenuEdit)
					{
						this.DoDragDrop(e.Item, DragDropEffects.Move);
					}
				}
			}
		}

		private void m_treeViewDataItems_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
		{
			try
			{
				// Both checks only set CancelEdit. The method goes on and still strips the marker
				// from the node text.
				if (!m_LabelEdit)
					e.CancelEdit = true;

				if (!m_CurrentMenuData.MenuRename)
					e.CancelEdit = true;

				// firstselectednode is null, user has closed all tabpage and
				// editing the label
				if (FirstSelectedNode == null)
					return;

				// check item initalised
				TreeNodeItem nodeItem = (TreeNodeItem)FirstSelectedNode.Tag;
				NodeObjectType nodeItemType = m_NodeObjectTypes.GetItem(nodeItem.ObjectType);

				// don't edit nodes, if complete data set isn't initialized
				if (nodeItemType.LoadChildsOnSelect == true && nodeItem.Initialized == false)
				{
					// The marker is removed so that the user edits, and saves, only the plain item
					// text.
					string tmpStr = FirstSelectedNode.Text.Replace(GetResources.Res("TreeNodeHelper.TreeNode.NotInitialized.Text"), string.Empty);
					e.Node.Text = tmpStr;
				}
			}
			catch (Exception ex)
			{
				vCCException.LogError(vCCExceptionType.General, ex, vCCExceptionSource.DataBase, "Error in event 'BeforeLabelEdit'", false);
			}
		}

		#endregion

		#region false

		#region False

		private void ContextMenu_Popup(object sender, EventArgs e)
		{
			// NewButton implementation
			List<ListOfValues> newChilds = CreateNewContextMenu();

			// remove all toolstripmenu items and add actually new menu items
			newToolStripMenuItem.DropDownItems.Clear();

			foreach (ListOfValues item in newChilds)
			{
				if (!string.IsNullOrEmpty(item.Text))
					newToolStripMenuItem.DropDownItems.Add(
						item.Text.Replace("&", string.Empty),
						(Image)item.ExtensionObject,
						new EventHandler(ContextMenuNew_Clicked));
			}


			// set configuration data, false only if edit module exists
			if (GetXmlConfiguration.RemoteDesktop == true)
			{
				toolStripMenuItemLock.Visible = false;

				toolStripMenuItemUnlock.Visible = false;

				toolStripSeparatorLock.Visible = false;

				toolStripMenuItemHistory.Visible = false;

				toolStripSeparatorHistory.Visible = false;
			}
			else
			{
				bool isLockDisplay = true;

				if (m_CurrentMenuData.LockInfoData.DisplayType == MenuDisplayType.Unlock)
					isLockDisplay = false;

				toolStripMenuItemLock.Visible = isLockDisplay;
				toolStripMenuItemUnlock.Visible = !isLockDisplay;
			}

			toolStripMenuItemLock.Enabled = m_CurrentMenuData.LockInfoData.ButtonEnabled;
			toolStripMenuItemUnlock.Enabled = m_CurrentMenuData.LockInfoData.ButtonEnabled;

			newToolStripMenuItem.Enabled = m_CurrentMenuData.MenuNew;
			toolStripMenuItemDelete.Enabled = m_CurrentMenuData.MenuDelete;
			toolStripMenuItemRename.Enabled = m_CurrentMenuData.MenuRename;

			toolStripMenuItemCut.Enabled = m_CurrentMenuData.MenuCut;
			toolStripMenuItemCopy.Enabled = m_CurrentMenuData.MenuCopy;
			toolStripMenuItemPaste.Enabled = m_CurrentMenuData.MenuPaste;
			toolStripMenuItemSave.Enabled = m_CurrentMenuData.MenuSave;

			toolStripMenuItemExport.Enabled = m_CurrentMenuData.MenuExport;
			toolStripMenuItemImport.Enabled = m_CurrentMenuData.MenuImport;
			toolStripMenuItemPrint.Enabled = m_CurrentMenuData.MenuPrint;

			toolStripMenuItemHistory.Enabled = m_CurrentMenuData.MenuHistory;
		}

		private void menuItemDelete_Click(object sender, EventArgs e)
		{
			DeleteTreeNode();
		}

		private void menuItemRename_Click(object sender, EventArgs e)
		{
			// Set before BeginEdit, because BeforeLabelEdit cancels the edit while this flag is
			// false. FirstSelectedNode must not be null here.
			m_LabelEdit = true;
			FirstSelectedNode.BeginEdit();
		}

		#endregion
		#endregion
	}
}
