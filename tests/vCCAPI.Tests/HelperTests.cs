/*
 * Covers ExtensionHelper's reads from a Hashtable of string arrays, and vCCUser.GetUserIdentity.
 * The extension tests key the table either by a ModuleTypes value cast to int or by a plain int.
 * The Int32 variants parse the first string of the array, and the bool argument decides between
 * returning a default and throwing when a read fails. The identity test swaps
 * Thread.CurrentPrincipal and restores it in finally, so the replaced principal does not carry
 * over to later code on the same thread.
 */
using System;
using System.Collections;
using System.Security.Principal;
using System.Threading;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.User;
using Xunit;

namespace prileno.vCCAPI.Tests
{
    public class HelperTests
    {
        /// <summary>
        /// Implements IvCCIdentity on top of GenericIdentity, so the principal's identity can be
        /// treated as the program's identity interface.
        /// </summary>
        private class Identity : GenericIdentity, IvCCIdentity
        {
            public Identity() : base("user") { }
            public string FullName { get { return "Full User"; } }
            public string FullNameNT4 { get { return @"DOMAIN\user"; } }
            public string Domain { get { return "DOMAIN"; } }
        }

        [Fact]
        public void ExtensionValuesAreReadFromTheFirstArrayElement()
        {
            // A lookup by ModuleTypes.vRD is expected to find the entry added under
            // (int)ModuleTypes.RemoteDesktop; of its two elements only "12" is read.
            var extensions = new Hashtable { { (int)ModuleTypes.RemoteDesktop, new[] { "12", "x" } }, { 7, new[] { "abc" } } };

            Assert.Equal("12", ExtensionHelper.GetFirstStringFromExtArray(extensions, ModuleTypes.vRD, false));
            Assert.Equal(12, ExtensionHelper.GetFirstInt32FromExtArray(extensions, ModuleTypes.vRD, true));
            Assert.Equal("abc", ExtensionHelper.GetFirstStringFromExtArrayByInt(extensions, 7, true));
        }

        [Fact]
        public void ExtensionErrorsGiveDefaultsOrThrow()
        {
            // Key 7 holds a value that is not a number, and key 8 holds an empty array.
            var extensions = new Hashtable { { 7, new[] { "abc" } }, { 8, new string[0] } };

            Assert.Equal(string.Empty, ExtensionHelper.GetFirstStringFromExtArray(extensions, ModuleTypes.Core, false));
            // "abc" cannot be parsed, so with the flag false the result is 0; the same call with
            // true throws FormatException further down.
            Assert.Equal(0, ExtensionHelper.GetFirstInt32FromExtArrayByInt(extensions, 7, false));
            Assert.Equal(string.Empty, ExtensionHelper.GetFirstStringFromExtArrayByInt(extensions, 8, false));
            Assert.ThrowsAny<Exception>(() => ExtensionHelper.GetFirstStringFromExtArray(extensions, ModuleTypes.Core, true));
            Assert.Throws<FormatException>(() => ExtensionHelper.GetFirstInt32FromExtArrayByInt(extensions, 7, true));
        }

        [Fact]
        public void UserIdentityComesFromTheThreadPrincipal()
        {
            // Saved so the finally block can put back the principal the thread had before the
            // test.
            IPrincipal previous = Thread.CurrentPrincipal;
            try
            {
                Thread.CurrentPrincipal = new GenericPrincipal(new Identity(), new string[0]);
                Assert.Equal("Full User", vCCUser.GetUserIdentity().FullName);

                Thread.CurrentPrincipal = new GenericPrincipal(new GenericIdentity("other"), new string[0]);
                // A plain GenericIdentity does not implement IvCCIdentity, and the call is
                // expected to fail with InvalidCastException.
                Assert.Throws<InvalidCastException>(() => vCCUser.GetUserIdentity());
            }
            finally
            {
                Thread.CurrentPrincipal = previous;
            }
        }
    }
}
