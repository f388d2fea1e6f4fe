/*
 * Declares the display names of match types as public string constants. Each constant carries the
 * identity type ids it covers and the mask to apply to its matches. Reflection through NameInfo
 * and GetInfos turns these attributes into data. GetMaskTypes builds the name-to-mask table used
 * for masking, and GetRegenerator builds an action that writes each name with its smallest
 * identity id through a stored procedure. Mask applies a chosen mask to a value. Adding a public
 * field here adds an entry to all of these, so a new constant needs its attributes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using EvneNo.Server.Data.Security;

namespace EvneNo.Server.Data.Matches
{
    public static class MatchTypeNames
    {
        #region Identity Types

        /// <summary>
        /// The order of attributes on a constant does not matter: MainId takes the minimum id, and
        /// MaskType needs exactly one MaskType attribute wherever it appears.
        /// </summary>
        [IdentityType(USGIdentityTypes.SocialSecurityNumber)]
        [IdentityType(InternalIdentityTypes.SocialSecurityNumber)]
        [IdentityType(GenericIdentityTypes.SocialSecurityNumber)]
        [IdentityType(InternalIdentityTypes.SocialSecurityNumberValue)]
        [MaskType(MaskType.LeaveLastFour)]
        public const string SocialSecurityNumber = "Social Security Number";

        [IdentityType(InternalIdentityTypes.CreditCardNumber)]
        [MaskType(MaskType.LeaveLastFour)]
        [IdentityType(GenericIdentityTypes.CreditCardNumber)]
        public const string CreditCardNumber = "Credit Card Number";

        [IdentityType(USGIdentityTypes.Password)]
        [IdentityType(IEIdentityTypes.PPSNumber)]
        [MaskType(MaskType.All)]
        [IdentityType(InternalIdentityTypes.AuthenticationValue)]
        [IdentityType(InternalIdentityTypes.Password)]
        [IdentityType(GenericIdentityTypes.Password)]
        [IdentityType(InternalIdentityTypes.GenericPasswordValue)]
        public const string Password = "Password";

        [IdentityType(USGIdentityTypes.SSSNumber)]
        [MaskType(MaskType.LeaveLastFour)]
        [IdentityType(InternalIdentityTypes.BankAccountNumber)]
        [IdentityType(InternalIdentityTypes.RoutingTransitNumber)]
        [IdentityType(GenericIdentityTypes.BankAccountNumber)]
        [IdentityType(InternalIdentityTypes.SwiftBankingIdentifier)]
        [IdentityType(InternalIdentityTypes.ACHRoutingCode)]
        public const string BankAccountNumber = "Bank Account Number";


        [IdentityType(InternalIdentityTypes.CanadaDriverLicense)]
        [IdentityType(InternalIdentityTypes.UKDriverLicenseNumber)]
        [IdentityType(USGIdentityTypes.DriverLicense)]
        [MaskType(MaskType.All)]
        [IdentityType(InternalIdentityTypes.ColorDriverLicense)]
        [IdentityType(InternalIdentityTypes.ColorDriverLicenseValue)]
        [IdentityType(GenericIdentityTypes.DriverLicense)]
        [IdentityType(InternalIdentityTypes.USDriverLicense)]
        public const string DriversLicense = "Drivers License";

        [IdentityType(USGIdentityTypes.MEDICAIDNumber)]
        [IdentityType(GenericIdentityTypes.BirthDate)]
        [IdentityType(USGIdentityTypes.DateOfBirth)]
        [IdentityType(CAINIdentityTypes.DateOfBirth)]
        [IdentityType(InternalIdentityTypes.DateOfBirth)]
        [MaskType(MaskType.All)]
        public const string DateOfBirth = "Date of Birth";

        [IdentityType(InternalIdentityTypes.TelephoneNumber)]
        [IdentityType(InternalIdentityTypes.TelephoneNumberValue)]
        [MaskType(MaskType.LeaveLastFour)]
        [IdentityType(GenericIdentityTypes.TelephoneNumber)]
        [IdentityType(USGIdentityTypes.TelephoneNumber)]
        public const string TelephoneNumber = "Telephone Number";

        [IdentityType(InternalIdentityTypes.URLValue)]
        [MaskType(MaskType.All)]
        [IdentityType(GenericIdentityTypes.EmailAddress)]
        [IdentityType(InternalIdentityTypes.URL)]
        [IdentityType(USGIdentityTypes.EmailAddress)]
        public const string EmailAddress = "Email Address";

        [IdentityType(InternalIdentityTypes.AddressValue)]
        [IdentityType(GenericIdentityTypes.Address)]
        [MaskType(MaskType.All)]
        [IdentityType(USGIdentityTypes.MedicareHealthInsuranceClaimNumber)]
        [IdentityType(InternalIdentityTypes.PersonalAddress)]
        public const string PersonalAddress = "Personal Address";

        [MaskType(MaskType.LeaveLastFour)]
        [IdentityType(GenericIdentityTypes.PassportNumber)]
        [IdentityType(InternalIdentityTypes.PassportNumber)]
        public const string PassportNumber = "Passport Number";

        [IdentityType(InternalIdentityTypes.MothersMaidenName)]
        [IdentityType(GenericIdentityTypes.MothersMaidenName)]
        [MaskType(MaskType.All)]
        public const string MothersMaidenName = "Mother's Maiden Name";

        [IdentityType(CAINIdentityTypes.SocialInsuranceNumberValue)]
        [MaskType(MaskType.All)]
        [IdentityType(CAINIdentityTypes.SocialInsuranceNumber)]
        public const string CanadaSIN = "Canada: SIN";

        [MaskType(MaskType.All)]
        [IdentityType(UKIdentityTypes.NationalInsuranceNumber)]
        [IdentityType(UKIdentityTypes.NationalInsuranceNumberValue)]
        public const string UnitedKingdomNINO = "United Kingdom: NINO";

        [MaskType(MaskType.All)]
        [IdentityType(UKIdentityTypes.NationalHealthServiceNumber)]
        [IdentityType(UKIdentityTypes.NationalHealthServiceNumberValue)]
        public const string UnitedKingdomNHS = "United Kingdom: NHS";

        [MaskType(MaskType.All)]
        [IdentityType(AUSIdentityTypes.TaxFileNumber)]
        [IdentityType(AUSIdentityTypes.TaxFileNumberValue)]
        public const string AustraliaTFN = "Australia: TFN";

        /// <summary>
        /// Matches of this type stay unmasked, because MaskDataProcessor returns early for a
        /// Nothing mask.
        /// </summary>
        [IdentityType(GenericIdentityTypes.UserDefinedType)]
        [MaskType(MaskType.Nothing)]
        [IdentityType(InternalIdentityTypes.UserDefinedType)]
        public const string UserDefinedType = "User Defined Type";

        [IdentityType(InternalIdentityTypes.Unknown)]
        [MaskType(MaskType.All)]
        [IdentityType(GenericIdentityTypes.Unknown)]
        public const string Unknown = "Unknown";

        [IdentityType(InternalIdentityTypes.MultiFindDataType)]
        [MaskType(MaskType.All)]
        [IdentityType(GenericIdentityTypes.MultiFind)]
        public const string MultiFind = "MultiFind";
        #endregion Identity Types

        #region SP

        /// <summary>
        /// This constant is private, so GetFields, which returns only public fields, does not pick
        /// it up as a match type.
        /// </summary>
        private const string SpEnsureMatchType = "Data_EnsureMatchType";

        #endregion

        #region Name Info
        /// <summary>
        /// Wraps one reflected constant of MatchTypeNames. Every property reads the field or its
        /// attributes again on each access, so nothing is cached.
        /// </summary>
        public class NameInfo
        {
            public NameInfo(FieldInfo info)
            {
                this.info = info;
            }

            public string Name
            {
                // Returns the constant's value, which is the display string, read statically with
                // a null target.
                get { return info.GetValue(null) as string; }
            }

            public string Title
            {
                // Returns the field's identifier, such as CanadaSIN, as opposed to its value
                // "Canada: SIN".
                get { return info.Name;}
            }

            public MaskType MaskType
            {
                get { 
                    // If there is more than one MaskType attribute, or none, the result is
                    // Unknown. Unknown is not one of the cases in Mask's switch, so Mask throws
                    // for it.
                    object[] attributes = info.GetCustomAttributes(typeof(MaskTypeAttribute), false);
                    if (attributes == null || attributes.Length != 1)
                        return MaskType.Unknown;

                    return ((MaskTypeAttribute)attributes[0]).Type;
                
                }
            }

            public int MainId
            {
                get
                {
                    // The smallest of the attached identity ids, so attribute order is irrelevant.
                    // A field with no IdentityType attribute makes Min throw on the empty list.
                    return IdentityTypes.Min();
                }
            }

            public List<int> IdentityTypes
            {
                get
                {
                    // Returns one id per IdentityType attribute on the field, in the order
                    // reflection returns them.
                    return info.GetCustomAttributes(typeof(IdentityTypeAttribute), false).Select(
                        attr => ((IdentityTypeAttribute)attr).Id).ToList();
                }
            }

            private FieldInfo info;
        }
        public static List<NameInfo> GetInfos()
        {
            // Returns one NameInfo per public field, which here means each public const declared
            // above.
            return typeof(MatchTypeNames).GetFields().Select(info => new NameInfo(info)).ToList();
        }

        #endregion
        /// <summary>
        /// Maps each display name to its mask. For example, "Telephone Number" maps to
        /// LeaveLastFour and "User Defined Type" maps to Nothing. The indexer assignment lets a
        /// repeated name overwrite the earlier entry instead of throwing.
        /// </summary>
        public static Dictionary<string, MaskType> GetMaskTypes()
        {

            var result = new Dictionary<string, MaskType>();


            foreach (NameInfo info in GetInfos())
            {
                result[info.Name] = info.MaskType;
            }

            return result;
        }
        
        public static string Mask(string input, MaskType type)
        {
            // Null and empty input both return an empty string, whatever the mask.
            if (string.IsNullOrEmpty(input))
                return string.Empty;

            switch (type)
            {
                case MaskType.Nothing:
                    return input;
                case MaskType.All:
                    // Always returns eight asterisks, so the masked text does not reveal the
                    // original length.
                    return "********";
                case MaskType.LeaveLastFour:
                    // Values of four characters or fewer are returned unchanged. A longer value
                    // such as "123456789" becomes "****6789".
                    if (input.Length <= 4)
                        return input;
                    return "****" + input.Substring(input.Length - 4);
                default:
                    // Any mask outside the three handled cases, including Unknown from
                    // NameInfo.MaskType, reaches this throw.
                    throw new ApplicationException("An unknown mask type.");

            }
        }

        public static Action<DataHelper> GetRegenerator()
        {
            // The returned action does nothing until it is called with a DataHelper. Each call
            // then runs Data_EnsureMatchType once per match type, passing its smallest identity id
            // and its display name.
            return db =>
                       {
                           foreach (var info in GetInfos())
                           {
                               db.ExecuteStoredProcedure(SpEnsureMatchType, info.MainId, info.Name);
                               
                           }
                       };
        }
    }
}
