/*
 * Checks how ValidateNewData runs its delegate over one item or a list, and how
 * NewDialogData.Clone copies its fields. The delegate receives the item and two flags, and the
 * ValidateResults it returns decide the list result: any non-OK result clears ValidateOK. In the
 * four-argument call, a NoCheck result ends the loop as a cancel, and the first bool chooses
 * whether only failures are returned. Item builds an entry with nothing but NewText set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using Xunit;

namespace prileno.vCCAPI.Tests
{
    public class NewDialogTests
    {
        private static NewDialogData Item(string text)
        {
            return new NewDialogData { NewText = text };
        }

        [Fact]
        public void ValidateSingleItemNeverOffersCancelAndWarnsByDefault()
        {
            // Nullable so the asserts can tell a flag that was never passed apart from one passed
            // as false.
            bool? warned = null, cancel = null;
            var validator = new ValidateNewData((d, w, c) => { warned = w; cancel = c; return ValidateResults.AlreadyExists; });

            Assert.Equal(ValidateResults.AlreadyExists, validator.Validate(Item("a")));
            Assert.True(warned);
            Assert.False(cancel);
        }

        [Fact]
        public void ValidateListKeepsOnlyFailuresWhenAsked()
        {
            var ok = Item("ok");
            var bad = Item("bad");
            var validator = new ValidateNewData((d, w, c) => d.NewText == "ok" ? ValidateResults.OK : ValidateResults.ForbiddenCharacter);

            // With false as the first flag both items are listed, and the single failure is enough
            // to make ValidateOK false.
            ValidateListResult all = validator.Validate(new List<NewDialogData> { ok, bad }, false, false);
            Assert.False(all.ValidateOK);
            Assert.Equal(2, all.ValidationList.Count);

            // With true only the failing item remains, carrying ForbiddenCharacter as its value.
            ValidateListResult failures = validator.Validate(new List<NewDialogData> { ok, bad }, true, false);
            Assert.False(failures.ValidateOK);
            Assert.Equal(ValidateResults.ForbiddenCharacter, Assert.Single(failures.ValidationList).Value);

            // An empty list is expected to count as valid and not canceled.
            ValidateListResult empty = validator.Validate(new List<NewDialogData>(), true, false);
            Assert.True(empty.ValidateOK);
            Assert.False(empty.ValidateCanceled);
        }

        [Fact]
        public void ValidateListStopsAtCancel()
        {
            var calls = new List<string>();
            var validator = new ValidateNewData((d, w, c) =>
            {
                calls.Add(d.NewText);
                return d.NewText == "second" ? ValidateResults.NoCheck : ValidateResults.OK;
            });

            // "second" returns NoCheck, which this call treats as a cancel. "third" never reaches
            // the delegate, and the result lists only the two items that were checked.
            ValidateListResult result = validator.Validate(new List<NewDialogData> { Item("first"), Item("second"), Item("third") }, false, true, true);

            Assert.True(result.ValidateCanceled);
            Assert.False(result.ValidateOK);
            Assert.Equal(new[] { "first", "second" }, calls);
            Assert.Equal(2, result.ValidationList.Count);
        }

        [Fact]
        public void CloneCopiesDataAndTabPageListButKeepsChildren()
        {
            var children = new List<NewDialogData> { Item("child") };
            var source = new NewDialogData
            {
                NewText = "text",
                NewDescription = "description",
                ObjectType = ObjectTypes.vRD_Connection,
                TabPages = new ArrayList { 1, 2 },
                NewDialogDataChildCollection = children,
                ExtendedImageId = 3,
                TemplateId = 4,
                DoNotSelectFirstNode = true,
            };

            // Clone copies the scalar fields and gives the clone its own TabPages list, while the
            // child collection stays shared by reference.
            var clone = (NewDialogData)source.Clone();
            clone.TabPages.Add(3);

            Assert.Equal("text", clone.NewText);
            Assert.Equal("description", clone.NewDescription);
            // The test expects the clone to report ObjectTypes.Connection for a source set to
            // vRD_Connection.
            Assert.Equal(ObjectTypes.Connection, clone.ObjectType);
            Assert.Equal(3, clone.ExtendedImageId);
            Assert.Equal(4, clone.TemplateId);
            Assert.True(clone.DoNotSelectFirstNode);
            // Adding a third page to the clone left the source with two, which shows the list was
            // copied.
            Assert.Equal(2, source.TabPages.Count);
            Assert.Same(children, clone.NewDialogDataChildCollection);

            // A source with null TabPages gives a clone with null TabPages.
            Assert.Null(((NewDialogData)new NewDialogData().Clone()).TabPages);
        }
    }
}
