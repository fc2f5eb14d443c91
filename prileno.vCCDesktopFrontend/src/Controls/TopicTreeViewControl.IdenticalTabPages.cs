/*
 * Decides whether a tree node data item may be moved over another item in a desktop topic by
 * comparing the dynamic tab pages stored for the source's parent with those stored for the target.
 * The comparison sorts each source page into one of two outcomes: it is identical to a target page
 * and can be skipped, or it differs and is queued for removal from the moved item. Conflicts and
 * missing approval roles end in a warning and a false result. Otherwise the user confirms deleting
 * the queued pages once, the answer is remembered in a field, and the surviving page list is
 * returned through tabPagesToCall.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;

namespace prileno.vCCDesktopFrontend.Controls
{
	public partial class TopicTreeViewControl : UserControl, ITopicTreeView
	{
		/// <summary>
		/// Returns true when the move may go on and false when it must be cancelled, including
		/// after any exception. tabPagesToCall stays null unless there are tab pages to remove.
		/// </summary>
		private bool CheckIdenticalTabPagesForDataItem(
			ref ArrayList tabPagesToCall, 
			NodeObjectType type1, 
			TreeNodeItem itemFrom, 
			NodeObjectType type2, 
			TreeNodeItem itemOver)
		{
			// Source tab pages are read for the moved item's parent, not for the item itself,
			// while target pages are read for the item it is dropped over.
			int intParentId = itemFrom.ParentId;
			int intTargetId = itemOver.Id;
			int intObjectId = itemFrom.Id;

			ArrayList tabPagesTarget = null;
			ArrayList tabPagesSource = null;
			ArrayList tabPagesSelect = new ArrayList();
			// Reset first so every early return leaves the caller with null.
			tabPagesToCall = null;
			List<ExtendedTabPageParameter> extendedTabPagesTarget = null;
			List<ExtendedTabPageParameter> extendedTabPagesSource = null;


			try
			{
				if (m_Topic.TopicType != TopicTypes.TopicTypeDesktop)
				{
					return true;
				}
				if (itemFrom.ObjectType == ObjectTypes.TopicItemObject)
				{
					return true;
				}
				// If both items sit under the same topic item ancestor, no tab page check is
				// needed.
				ITreeNodeItem ItemA = TreeNodeHelper.GetParentTreeNodeItemByType(ObjectTypes.TopicItemObject, itemFrom, true);
				ITreeNodeItem ItemB = TreeNodeHelper.GetParentTreeNodeItemByType(ObjectTypes.TopicItemObject, itemOver, true);
				if (ItemA == ItemB)
				{
					return true;
				}
				tabPagesSource = ModuleAccessor.GetObjectTypeTabPages(type1.ObjectType);
				tabPagesSource = DataItemsDb.SelectDataItemTabPages(tabPagesSource, intParentId);
				foreach (TabPageType typeTemp in tabPagesSource)
				{
					if (tabPagesSelect == null)
					{
						tabPagesSelect = new ArrayList();
					}
					// Clones are collected so the id rewrites further down change only this
					// working list, not the objects returned by the database call.
					tabPagesSelect.Add((TabPageType) typeTemp.Clone());
				}
				tabPagesTarget = ModuleAccessor.GetObjectTypeTabPages(type2.ObjectType);
				tabPagesTarget = DataItemsDb.SelectDataItemTabPages(tabPagesTarget, intTargetId);
				// With no tab pages on either side there is nothing to compare.
				if ((tabPagesSelect == null || tabPagesSelect.Count == 0) && tabPagesTarget.Count == 0)
				{
					return true;
				}

				bool boolExtendedTypeFound = false;
				bool boolAnyExtendedTypeFound = false;
				bool boolExtedTypeRoleServerNeededNotFound = false;
				bool boolExtedTypeRoleClientNeededNotFound = false;
				extendedTabPagesTarget = new List<ExtendedTabPageParameter>();
				extendedTabPagesSource = new List<ExtendedTabPageParameter>();

				bool exTabExits = false;

				// Records whether the target carries a Reference or IntendedAction page; the
				// missing-role warnings below apply only then.
				foreach (TabPageType type in tabPagesTarget)
				{
					if (type.ExtendedType == vCCAPI.TabPage.TabPageExtendedTypes.Reference ||
					    type.ExtendedType == vCCAPI.TabPage.TabPageExtendedTypes.IntendedAction)
					{
						exTabExits = true;
						break;
					}
				}

				bool blnSkipSource = false; 
				foreach (TabPageType type1Old in tabPagesSelect)
				{
					// Only dynamic pages are compared; static pages never reach either result
					// list.
					if (type1Old.IsDynamic == true)
					{
					    blnSkipSource = false;
					    // Reset for each source page, so the approval-state flags reflect a match
					    // for this page only.
					    boolExtendedTypeFound = false;
                        foreach (TabPageType type2Exists in tabPagesTarget)
						{
                            //exceptions (Verküpfung)
                            if ((int)type1Old.Id == (int)TabControlTypes.Link && (int)type2Exists.Id == (int)TabControlTypes.Link)
                            {
                                blnSkipSource = true;
                                break;
                            }
                            if ((int)type1Old.Id == (int)TabControlTypes.LinkRoleClient && (int)type2Exists.Id == (int)TabControlTypes.LinkRoleClient)
                            {
                                blnSkipSource = true;
                                break;
                            }
                            else if
							    (
								    (type1Old.Id == type2Exists.Id && type1Old.ControlFullName == type2Exists.ControlFullName) ||
                                    //for HARDCODED Workflow !
                                    ((int)type1Old.Id == (int)TabControlTypes.GroupWorkflow && (int)type2Exists.Id == (int)TabControlTypes.GroupWorkflow)
								    )
							{
								// Same type with equal template, version and role is an exact
								// match, so this source page needs no change.
								if
								    (
									    type1Old.TemplateId == type2Exists.TemplateId	&&
									    type1Old.VersionId == type2Exists.VersionId &&
									    type1Old.RoleId == type2Exists.RoleId
								    )
								{
									blnSkipSource = true;
									break;
								}

								// Same type but different parameters is a conflict; for template
								// references and subtree chart prints the source's parameters are
								// kept, for other types the target's.
								if ((int)type1Old.Id == (int)TabControlTypes.ReferenceToTemplateTreeNodeRoleClient ||
								    (int)type1Old.Id == (int)TabControlTypes.ReferenceToTemplateTreeNodeRoleServer || 
									(int)type1Old.Id == (int)TabControlTypes.SubTreeChartPrint)
								{
									extendedTabPagesSource.Add(
										new ExtendedTabPageParameter(
                                            type1Old.Id, 
											type1Old.TemplateId,
											type1Old.VersionId,
											type1Old.RoleId));
								}
								else
								{
									extendedTabPagesSource.Add(
										new ExtendedTabPageParameter(
											type2Exists.Id,
											type2Exists.TemplateId,
											type2Exists.VersionId,
											type2Exists.RoleId));
								}

								boolExtendedTypeFound = true;
								boolAnyExtendedTypeFound = true;
								break;
							}
						}

						// Reached both when no target page of the same type exists and after a
						// conflict, so a conflicting page is also queued for removal.
						if (blnSkipSource == false)
						{
							// An approval-state page with no same-type counterpart on the target
							// marks that the target lacks the needed role.
							if ((int)type1Old.Id == ((int)(TabControlTypes.ServerApprovalState)) && !boolExtendedTypeFound)
							{
								boolExtedTypeRoleServerNeededNotFound = true;
							}
							if ((int)type1Old.Id == ((int)(TabControlTypes.ClientApprovalState)) && !boolExtendedTypeFound)
							{
								boolExtedTypeRoleClientNeededNotFound = true;
							}

							// TFS #7554: Aussenluftanforderungen - Zuordnung/ Verweis auf Bauteil - Installationsraum/Raum/Ablufelemente
							// if the type is a template tree node reference or a subtree chart print then use ids from tree node item 
							// for the new tab page creation
                            if ((int)type1Old.Id == (int)TabControlTypes.ReferenceToTemplateTreeNodeRoleClient ||
                                (int)type1Old.Id == (int)TabControlTypes.ReferenceToTemplateTreeNodeRoleServer ||
                                (int)type1Old.Id == (int)TabControlTypes.SubTreeChartPrint)
							{
								// Parameters are refreshed from the moved item's own stored tab
								// page rows; the first row with the same page type wins.
								List<ExtendedTabPageParameter> tabExtendedAll = DataItemsDb._SelectAllDataItemTabPages(itemFrom.Id);
								foreach (ExtendedTabPageParameter paramChart in tabExtendedAll)
								{
                                    if (paramChart.TabPageType == type1Old.Id)
									{
										type1Old.VersionId = paramChart.VersionId;
										type1Old.RoleId = paramChart.RoleId;
										type1Old.TemplateId = paramChart.TemplateId;
										break;
									}
								}
							}

							extendedTabPagesTarget.Add(
								new ExtendedTabPageParameter(
									type1Old.Id,
									type1Old.TemplateId,
									type1Old.VersionId,
									type1Old.RoleId));

						}
					}
				}

				// Removal is needed only if at least one dynamic source page had no exact match.
				if (extendedTabPagesTarget.Count > 0)
				{
					// Client items moved onto a target with Reference or IntendedAction pages but
					// without the client approval role are refused.
					if (boolExtedTypeRoleClientNeededNotFound && itemFrom.ObjectType == ObjectTypes.ClientItemObject)
					{
						if (exTabExits == true)
						{
							m_MoveNeedRoleLastDialogResult =
								MessageBox.Show(
									GetResources.Res("TopicTreeView.MoveTreeNode.NeedClientRole.Text"),
									ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StandardAccept),
									MessageBoxButtons.OK,
									MessageBoxIcon.Warning);
							return false;
						}
					}
					if (boolExtedTypeRoleServerNeededNotFound && itemFrom.ObjectType == ObjectTypes.ServerItemObject)
					{
						if (exTabExits == true)
						{
							m_MoveNeedRoleLastDialogResult =
								MessageBox.Show(
									GetResources.Res("TopicTreeView.MoveTreeNode.NeedServerRole.Text"),
									ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StandardAccept),
									MessageBoxButtons.OK,
									MessageBoxIcon.Warning);
							return false;
						}
					}
					// Any same-type conflict cancels the move after a warning, before anything is
					// deleted.
					if (boolAnyExtendedTypeFound)
					{
						m_SameTypeDifferentTemplateDialogResult =
							MessageBox.Show(
								GetResources.Res("TopicTreeView.MoveTreeNode.SameTypeDifferentTemplate.Text"),
								ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StandardAccept),
								MessageBoxButtons.OK,
								MessageBoxIcon.Warning);
						return false;
					}

					// A previously stored answer is reused, so moving several nodes in one
					// operation asks only once; None means not asked yet.
					DialogResult dRes = m_MoveDeleteTabsLastDialogResult;
					if (dRes == DialogResult.None)
					{
						dRes = MessageBox.Show(
							this,
							GetResources.Res("TopicTreeView.MoveTreeNode.DeleteRoles.Text"),
							ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StandardAccept),
							MessageBoxButtons.YesNo,
							MessageBoxIcon.Warning);
					}
					m_MoveDeleteTabsLastDialogResult = dRes;
					if (dRes == DialogResult.No)
					{
						return false;
					}
					else if (dRes == DialogResult.Yes)
					{
						// A detail form object for the moved item is built only to delete its tab
						// pages and is released afterwards.
						tempDetailFormObject = new DetailFormObject(
							type1,
							itemFrom,
							this,
							m_TreeNodeHelper,
							m_NodeObjectTypes,
							null, false);
						tempDetailFormObject.TreeNodeItemDeleteTabPages(
							extendedTabPagesTarget, true);
						foreach (ExtendedTabPageParameter tempParam in extendedTabPagesTarget)
						{
							// Each queued page is removed from the database under the moved item's
							// own id and from the working list. Whether the list entry is found
							// depends on how TabPageType defines equality.
							DataItemsDb.RemoveDataItemTabPage(intObjectId,
						    									tempParam.TabPageType,
						    									tempParam.TemplateId,
						    									tempParam.VersionId,
						    									tempParam.RoleId);
							TabPageType searchType = new TabPageType(tempDetailFormObject.TreeNodeItem.ObjectType);
							searchType.Id = tempParam.TabPageType;
							searchType.TemplateId = tempParam.TemplateId;
							searchType.VersionId = tempParam.VersionId;
							searchType.RoleId = tempParam.RoleId;
							tabPagesSelect.Remove(searchType);
							searchType = null;
						}
						// Rows are inserted for the parameters collected in extendedTabPagesSource
						// and mirrored in the working list.
						foreach (ExtendedTabPageParameter tempParam in extendedTabPagesSource)
						{
							DataItemsDb.InsertDataItemTabPage(
								intObjectId,
								tempParam.TabPageType,
								tempParam.TemplateId,
								tempParam.VersionId,
								tempParam.RoleId);
							TabPageType type = new TabPageType(tempDetailFormObject.TreeNodeItem.ObjectType);
							type.Id = tempParam.TabPageType;
							type.TemplateId = tempParam.TemplateId;
							type.VersionId = tempParam.VersionId;
							type.RoleId = tempParam.RoleId;
							tabPagesSelect.Add(type);
							type = null;
						}
						tempDetailFormObject = null;
					}
					// A new ArrayList copies the references, so clearing tabPagesSelect in finally
					// does not empty the returned list.
					tabPagesToCall = new ArrayList(tabPagesSelect);
				}
				return true;
			}
			catch(Exception)
			{
				return false;
			}
			finally
			{
				// Clears the working lists on every path. tabPagesSource and
				// extendedTabPagesSource are not cleared here.
				if(tabPagesSelect != null)
				{
					tabPagesSelect.Clear();
					tabPagesSelect = null;
				}
				if (tabPagesTarget != null)
				{
					tabPagesTarget.Clear();
					tabPagesTarget = null;
				}
				if (extendedTabPagesTarget != null)
				{
					extendedTabPagesTarget.Clear();
					extendedTabPagesTarget = null;
				}
			}
		}
	}
}
