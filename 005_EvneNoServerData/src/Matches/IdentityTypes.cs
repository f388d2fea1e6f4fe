/*
 * Holds constant ids only, one static class per family of searches. Each family starts at its own
 * multiple of 100: generic 0–13, internal 100–126, then 200, 300, 400, 500 and 600. So no id is
 * shared between two classes.
 */
namespace EvneNo.Server.Data.Matches
{
	// Identity type ids that endpoints report for a match, grouped by the family of searches that finds them.
	// MatchTypeNames maps each id to a match type; the smallest id of a match type is its id in MatchTypes.

	public static class GenericIdentityTypes
	{
		/// <summary>
		/// These are const, so each value is copied into every assembly that uses it when that
		/// assembly compiles. A changed value is seen only after those assemblies are rebuilt, and
		/// ids that endpoints have already reported keep their old meaning.
		/// </summary>
		public const int Unknown = 0;
		public const int SocialSecurityNumber = 1;
		public const int CreditCardNumber = 2;
		public const int Password = 3;
		public const int BankAccountNumber = 4;
		public const int DriverLicense = 5;
		public const int BirthDate = 6;
		public const int TelephoneNumber = 7;
		public const int EmailAddress = 8;
		public const int Address = 9;
		public const int PassportNumber = 10;
		public const int MothersMaidenName = 11;
		public const int UserDefinedType = 12;
		public const int MultiFind = 13;
	}

	public static class InternalIdentityTypes
	{
		public const int Unknown = 100;
		public const int SocialSecurityNumber = 101;
		/// <summary>
		/// Several searches have a paired ...Value id directly after the main id, as here. By the
		/// rule above, when both ids map to one match type, that type's MatchTypes id is the
		/// smaller one, 101. Inserting or reordering ids can therefore change which id a match type
		/// gets.
		/// </summary>
		public const int SocialSecurityNumberValue = 102;
		public const int CreditCardNumber = 103;
		public const int Password = 104;
		public const int AuthenticationValue = 105;
		public const int GenericPasswordValue = 106;
		public const int BankAccountNumber = 107;
		public const int RoutingTransitNumber = 108;
		public const int SwiftBankingIdentifier = 109;
		public const int ACHRoutingCode = 110;
		public const int USDriverLicense = 111;
		public const int CanadaDriverLicense = 112;
		public const int UKDriverLicenseNumber = 113;
		public const int ColorDriverLicense = 114;
		public const int ColorDriverLicenseValue = 115;
		public const int DateOfBirth = 116;
		public const int TelephoneNumber = 117;
		public const int TelephoneNumberValue = 118;
		public const int URL = 119;
		public const int URLValue = 120;
		public const int PersonalAddress = 121;
		public const int AddressValue = 122;
		public const int PassportNumber = 123;
		public const int MothersMaidenName = 124;
		public const int UserDefinedType = 125;
		public const int MultiFindDataType = 126;
	}

	public static class USGIdentityTypes
	{
		public const int SocialSecurityNumber = 200;
		public const int Password = 201;
		public const int SSSNumber = 202;
		public const int DriverLicense = 203;
		public const int MEDICAIDNumber = 204;
		public const int DateOfBirth = 205;
		public const int TelephoneNumber = 206;
		public const int EmailAddress = 207;
		public const int MedicareHealthInsuranceClaimNumber = 208;
	}

	public static class IEIdentityTypes
	{
		/// <summary>
		/// A family may hold a single id, but the next family still begins at the next hundred. New
		/// ids added here stay within 300–399.
		/// </summary>
		public const int PPSNumber = 300;
	}

	public static class CAINIdentityTypes
	{
		public const int SocialInsuranceNumber = 400;
		public const int SocialInsuranceNumberValue = 401;
		public const int DateOfBirth = 402;
	}

	public static class UKIdentityTypes
	{
		public const int NationalInsuranceNumber = 500;
		public const int NationalInsuranceNumberValue = 501;
		public const int NationalHealthServiceNumber = 502;
		public const int NationalHealthServiceNumberValue = 503;
	}

	public static class AUSIdentityTypes
	{
		public const int TaxFileNumber = 600;
		public const int TaxFileNumberValue = 601;
	}
}
