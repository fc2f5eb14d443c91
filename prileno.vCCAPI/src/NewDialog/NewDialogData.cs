using System;
using System.Collections.Generic;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.TabPage;

namespace prileno.vCCAPI.NewDialog
{
    /// <summary>
    /// Validates the new data that is passed to the Validate method.
    /// </summary>
    public class ValidateNewData
    {
        /// <summary>
        /// Set once in the constructor and never replaced; every Validate overload calls through
        /// it, so a null delegate fails only at the first validation.
        /// </summary>
        private ValidateNewDataDelegate m_Validate;
        /// <summary>
        /// Creates a new instance of the ValidateNewData class.
        /// </summary>
        /// <param name="validate">Delegate that contains the validate method</param>
        public ValidateNewData(ValidateNewDataDelegate validate)
        {
            this.m_Validate = validate;
        }

        /// <summary>
        /// Validates the new data that is passed. Uses the delegate
        /// method that was passed in the constructor.
        /// </summary>
        /// <param name="data">Data that should be validated</param>
        /// <param name="showWarningMessage">Determines if the warning message should be displayed if the item is invalid.</param>
        /// <returns>The result of the validation.</returns>
        public ValidateResults Validate(NewDialogData data, bool showWarningMessage)
        {
            // The single-item path always passes false for the cancel button, so a user can never
            // cancel through this overload and CanceledByUser only comes back if the delegate
            // returns it on its own.
            return this.m_Validate(data, showWarningMessage,false);
        }

        /// <summary>
        /// Validates the new data that is passed. Uses the delegate
        /// method that was passed in the constructor.
        /// </summary>
        /// <param name="data">Data that should be validated</param>
        /// <returns>The result of the validation.</returns>
        public ValidateResults Validate(NewDialogData data)
        {
            return this.Validate(data,true);
        }

        /// <summary>
        /// Validates the new data of all items in the list.
        /// </summary>
        /// <param name="data">the list with all items that should be validated</param>
        /// <param name="returnOnlyNotValid">Determines if only the not valid instances of the dictionary should be returned</param>
        /// <param name="showCancelButton">If true show the cancel button in message dialog</param>
        /// <returns>A list of all class instances and the corresponding validation results</returns>
        public ValidateListResult Validate(List<NewDialogData> data, bool returnOnlyNotValid, bool showCancelButton)
        {
            // The warning message is always shown on this path; use the four-argument overload to
            // validate quietly.
            return this.Validate(data, returnOnlyNotValid, true, showCancelButton);
        }

        /// <summary>
        /// Validates the new data of all items in the list.
        /// </summary>
        /// <param name="data">the list with all items that should be validated</param>
        /// <param name="returnOnlyNotValid">
        /// Determines if only the not valid instances of the dictionary should be returned
        /// If false all data instances are returned, even the ones with ValidateResult = ValidateOK
        /// If true only the invalid instances are returned
        /// </param>
        /// <param name="showWarningMessage">
        /// Determines if the warning message should be displayed if the item is invalid.
        /// </param>
        /// <param name="showCancelButton">If true show the cancel button in message dialog</param>
        /// <returns>A list of all class instances and the corresponding validation results</returns>
        public ValidateListResult Validate(List<NewDialogData> data, bool returnOnlyNotValid, bool showWarningMessage, bool showCancelButton)
        {
            // ValidateOK starts true and is only cleared, so an empty list returns ValidateOK
            // true, ValidateCanceled false and an empty ValidationList.
            ValidateListResult results = new ValidateListResult();
            results.ValidateOK = true;

            ValidateResults validateResult;
            foreach (NewDialogData newDialogData in data)
            {
                // Each item runs the delegate in list order, so any warning dialogs appear one
                // after another in that same order.
                validateResult = this.m_Validate(newDialogData, showWarningMessage, showCancelButton);
                if (validateResult != ValidateResults.OK)
                {
                    results.ValidateOK = false;
                    // Items are keys in a dictionary, so the same NewDialogData instance appearing
                    // twice in the list throws ArgumentException on the second Add.
                    results.ValidationList.Add(newDialogData, validateResult);
                    // A cancel stops the loop at once: items after it are never validated and are
                    // absent from ValidationList, so callers must check ValidateCanceled before
                    // trusting the list as complete.
                    if (validateResult == ValidateResults.CanceledByUser)
                    {
                        results.ValidateCanceled = true;
                        break;
                    }
                }
                else
                {
                    // With returnOnlyNotValid false, the list holds every validated item; with
                    // true, only failures, so a count of zero then means all passed.
                    if (returnOnlyNotValid == false)
                    {
                        results.ValidationList.Add(newDialogData, validateResult);
                    }
                }
            }
            // Dictionary enumeration order is not guaranteed, so callers should not rely on
            // ValidationList matching the input order.
            return results;
        }
    }

    /// <summary>
    /// Class for TreeNode.Tag to store all parameters.
    /// </summary>
    public class NewDialogData : ICloneable
    {
        public NewDialogData()
        {
        }
        private object m_NewExtensionObject;
        /// <summary>
        /// Text, description and change-log extension start as empty strings rather than null; the
        /// list and object fields start null.
        /// </summary>
        private string m_NewText = "";
        private string m_NewDescription = "";
        private ObjectTypes m_ObjectType;
        private ArrayList m_TabPages;
        private List<NewDialogData> m_NewDialogDataChildCollection;
        private List<ObjectTypes> m_DynamicHideObjectTypes;
        private string m_ChangeLogExtension = "";
        private int m_Id;
        /// <summary>
        /// Starts at -1 so an item with no extended image can be told apart from image id 0.
        /// </summary>
        private int m_ExtendedImageId = -1;

        /// <summary>
        ///	Gets or sets the new text for the object.
        /// </summary>
        public virtual string NewText
        {
            get
            {
                return this.m_NewText;
            }
            set
            {
                this.m_NewText = value;
            }
        }

        /// <summary>
        /// Gets or sets the new description.
        /// </summary>
        public virtual string NewDescription
        {
            get
            {
                return this.m_NewDescription;
            }
            set
            {
                this.m_NewDescription = value;
            }
        }

        /// <summary>
        /// An object for getting other parameters from the new dialog.
        /// </summary>
        public virtual object NewExtensionObject
        {
            get
            {
                return this.m_NewExtensionObject;
            }
            set
            {
                this.m_NewExtensionObject = value;
            }
        }

        /// <summary>
        /// Gets or sets the tab pages that could be inserted with the new item.
        /// </summary>
        public virtual ArrayList TabPages
        {
            get
            {
                return this.m_TabPages;
            }
            set
            {
                this.m_TabPages = value;
            }
        }

        /// <summary>
        /// Gets or sets the new object type.
        /// </summary>
        public virtual ObjectTypes ObjectType
        {
            get
            {
                return this.m_ObjectType;
            }
            set
            {
                this.m_ObjectType = value;
            }
        }

        /// <summary>
        /// a list with childs to Add
        /// </summary>
        public virtual List<NewDialogData> NewDialogDataChildCollection
        {
            get
            {
                return this.m_NewDialogDataChildCollection;
            }
            set
            {
                this.m_NewDialogDataChildCollection = value;
            }
        }

        /// <summary>
        /// Gets or sets the dynamic hide feature.
        /// </summary>
        public virtual List<ObjectTypes> DynamicHideObjectTypes
        {
            get
            {
                return this.m_DynamicHideObjectTypes;
            }
            set
            {
                this.m_DynamicHideObjectTypes = value;
            }
        }

        /// <summary>
        /// Gets or sets the changelog extension.
        /// </summary>
        public virtual string ChangeLogExtension
        {
            get
            {
                return this.m_ChangeLogExtension;
            }
            set
            {
                this.m_ChangeLogExtension = value;
            }
        }

        /// <summary>
        /// Gets or sets the new data id.
        /// </summary>
        public virtual int DataItemId
        {
            get
            {
                return this.m_Id;
            }
            set
            {
                this.m_Id = value;
            }
        }

        /// <summary>
        /// Gets or sets the id for the extended Image (Session,...
        /// identifies the image that will get displayed in the tree for the new item)
        /// for image id's see: ReservedExtensionIDs enum
        /// </summary>
        public int ExtendedImageId
        {
            get
            {
                return this.m_ExtendedImageId;
            }
            set
            {
                this.m_ExtendedImageId = value;
            }
        }

        private string m_ExtraTag = string.Empty;
        /// <summary>
        /// The tag of a TreeNode can not be used because it 
        /// is already in use with NewDialogData. So the 
        /// ExtraTag is hack to read this value from TreeNode.Tag.
        /// </summary>
        public string ExtraTag
        {
            get { return m_ExtraTag; }
            set { m_ExtraTag = value; }
        }


        /// <summary>
        /// False by default, so the first node is selected unless a caller opts out.
        /// </summary>
        private bool m_DoNotSelectFirstNode;
        /// <summary>
        /// In the ClipboardPaste the nodes are added directly to the selected node.
        /// Afterwards the first node should NOT be selected.
        /// DO NOT FORGET TO SELECT THE NODE ITSELF!
        /// </summary>
        public bool DoNotSelectFirstNode
        {
            get { return this.m_DoNotSelectFirstNode; }
            set { this.m_DoNotSelectFirstNode = value; }
        }

        /// <summary>
        /// Describes the id of the Template other item have to saved with
        /// </summary>
        public int TemplateId
        {
            get { return this.m_TemplateId; }
            set { this.m_TemplateId = value; }
        }

        /// <summary>
        /// In a MOVE/COPY operation we need to store the TreeNode/ITreeNodeItem that should be moved/copied
        /// </summary>
        public ITreeNodeItem CopySourceItem 
        {
            get { return this.mCopySourceItem; }
            set { this.mCopySourceItem = value; }
        }
        private int m_TemplateId;
        private ITreeNodeItem mCopySourceItem;

        #region ICloneable Members

        /// <summary>
        /// Shallow apart from TabPages: the child collection, hide list, extension object and copy
        /// source stay shared with the original, so changing one of those lists affects both
        /// copies.
        /// </summary>
        public object Clone()
        {
            NewDialogData newDialogData = new NewDialogData();
            newDialogData.ChangeLogExtension = this.ChangeLogExtension;
            newDialogData.CopySourceItem = this.CopySourceItem;
            newDialogData.DataItemId = this.DataItemId;
            newDialogData.ExtraTag = this.ExtraTag;
            newDialogData.DynamicHideObjectTypes = this.DynamicHideObjectTypes;
            newDialogData.ExtendedImageId = this.ExtendedImageId;
            newDialogData.NewDescription = this.NewDescription;
            newDialogData.NewDialogDataChildCollection = this.NewDialogDataChildCollection;
            newDialogData.NewExtensionObject = this.NewExtensionObject;
            newDialogData.NewText = this.NewText;
            newDialogData.ObjectType = this.ObjectType;
            // TabPages may be null; the clone then keeps null, and ArrayList.Clone copies only the
            // list, not the pages in it.
            if(this.TabPages != null)
                newDialogData.TabPages = (ArrayList)this.TabPages.Clone();
            newDialogData.TemplateId = this.TemplateId;
            newDialogData.DoNotSelectFirstNode = this.m_DoNotSelectFirstNode;
            return newDialogData;
        }

        #endregion
    }

    /// <summary>
    /// Returned result of the ValidateNewData.Validate method.
    /// </summary>
    public class ValidateListResult
    {
        /// <summary>
        /// A fresh result starts with both flags false, so a caller must set ValidateOK itself as
        /// the validator does.
        /// </summary>
        private bool validateOK;
        private bool validateCanceled;
        private Dictionary<NewDialogData, ValidateResults> validationList;

        /// <summary>
        /// Returns true if every Validate method returns ValidateResults.OK.
        /// </summary>
        public bool ValidateOK
        {
            get
            {
                return this.validateOK;
            }
            set
            {
                this.validateOK = value;
            }
        }

        /// <summary>
        /// Returns true if the user canceled the NewDialog.
        /// </summary>
        public bool ValidateCanceled
        {
            get
            {
                return this.validateCanceled;
            }
            set
            {
                this.validateCanceled = value;
            }
        }

        /// <summary>
        /// List of validated data method calls.
        /// </summary>
        public Dictionary<NewDialogData, ValidateResults> ValidationList
        {
            get
            {
                // Created lazily so callers can Add without a null check; a null assigned through
                // the setter is replaced on the next read.
                if (this.validationList == null)
                {
                    this.validationList = new Dictionary<NewDialogData, ValidateResults>();
                }
                return this.validationList;
            }
            set
            {
                this.validationList = value;
            }
        }
    }
}
