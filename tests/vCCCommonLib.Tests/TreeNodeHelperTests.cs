/*
 * Checks TreeNodeHelper.CheckItemTextRules against the naming rules TestModule's structure gives
 * type 9002, for a new item below a folder that already holds "box1". Each candidate text is built
 * to break one rule, and the expected result names that rule; "box2" breaks none.
 */
using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Helper;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class TreeNodeHelperTests
    {
        [Fact]
        public void CheckItemTextRules_AppliesNamingRulesOfObjectType()
        {
            TestModule.LoadAsLicensedModule();
            GetXmlConfiguration.FileMode = true;
            // rules of type 9002: 2 to 10 characters, no \ or /, an x required, unique below its parent
            TreeNodeItem folder = new TreeNodeItem { Id = 1, ObjectType = (ObjectTypes)9001, Text = "Folder" };
            TreeNodeItem sibling = new TreeNodeItem { Id = 2, ObjectType = (ObjectTypes)9002, Text = "box1", ParentTreeNodeItem = folder };
            folder.ChildTreeNodeItems = new List<TreeNodeItem> { sibling };
            // The item has no text yet and is linked to the folder without being in its child
            // list, so box1 is the only sibling it can clash with.
            TreeNodeItem item = new TreeNodeItem { Id = 3, ObjectType = (ObjectTypes)9002, ParentTreeNodeItem = folder };

            ValidateResults Check(string text) =>
                TreeNodeHelper.CheckItemTextRules(null, TopicTypes.RemoteDesktop, item, text, folder, false, false, false, false);

            // "x" contains the required x but has 1 character, under the minimum of 2; eleven x
            // characters exceed the maximum of 10.
            Assert.Equal(ValidateResults.InvalidLength_TooShort, Check("x"));
            Assert.Equal(ValidateResults.InvalidLength_TooLong, Check("xxxxxxxxxxx"));
            Assert.Equal(ValidateResults.ForbiddenCharacter, Check("a/x"));
            Assert.Equal(ValidateResults.RequiredCharacterMissing, Check("abc"));
            // "BOX1" differs from the sibling only in case and is still expected to count as
            // already existing.
            Assert.Equal(ValidateResults.AlreadyExists, Check("BOX1"));
            // "box2" has 4 characters, contains x, has no slash and has no sibling of that name.
            Assert.Equal(ValidateResults.OK, Check("box2"));
        }
    }
}
