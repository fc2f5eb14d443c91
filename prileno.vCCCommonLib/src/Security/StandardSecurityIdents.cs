/*
 * Defines underscore-delimited permission strings for deleting, editing, reading, creating
 * sub-items and turning off inheritance.
 */
namespace prileno.vCCCommonLib.Security
{
	public static class StandardSecurityIdents
	{
		public const string DELETE= "_Delete_";
		public const string EDIT= "_Edit_";
		public const string READ= "_Read_";
		public const string CREATESUBITEMS= "_CreateSubItems_";
		public const string NOINHERIT= "_NoInherit_";
	}
}
