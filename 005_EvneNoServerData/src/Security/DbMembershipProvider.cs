/*
 * Implements an ASP.NET membership provider over the Memberships table, where each user is a row
 * keyed by application name and user name. Passwords are stored as a PBKDF2 hash with a random
 * salt, both in Base64. Every statement goes through Execute, which opens its own DataHelper and
 * connection, so no two statements share a transaction. CheckPassword is where failed logins are
 * counted and lockout is set, and UnlockUser clears it.
 */
using System;
using System.Collections.Specialized;
using System.Configuration.Provider;
using System.Data;
using System.Data.Common;
using System.Security.Cryptography;
using System.Web.Security;

namespace EvneNo.Server.Data.Security
{
	/// <summary>
	/// Membership provider that keeps the console's users in the product database (table Memberships),
	/// passwords salted and hashed; an account is locked out after too many failed logins.
	/// </summary>
	public class DbMembershipProvider : MembershipProvider, IMembershipProvider
	{
		/// <summary>
		/// ReadUser reads these columns by index in this order, from 0 Id to 8 LastLockoutDate, so
		/// the two must change together.
		/// </summary>
		private const string UserFields = "[Id], [UserName], [Email], [IsApproved], [IsLockedOut], [CreationDate], [LastLoginDate], [LastPasswordChangedDate], [LastLockoutDate]";
		private const int SaltSize = 16;
		/// <summary>
		/// The iteration count is not stored with the hash, so changing it makes every stored hash
		/// fail to match. The salt size can change, because each stored salt is read back as it is.
		/// </summary>
		private const int HashIterations = 1000;

		private string applicationName;
		private int maxInvalidPasswordAttempts;
		private int minRequiredPasswordLength;
		private int minRequiredNonAlphanumericCharacters;

		public override void Initialize(string name, NameValueCollection config)
		{
			if (config == null)
				config = new NameValueCollection();

			// An empty name falls back to DbMembershipProvider.
			base.Initialize(string.IsNullOrEmpty(name) ? "DbMembershipProvider" : name, config);

			applicationName = config["applicationName"] ?? "/";
			// A missing or unparsable value takes the default: 5 failures, a length of 1, and no
			// non-alphanumeric characters required.
			maxInvalidPasswordAttempts = GetIntValue(config, "maxInvalidPasswordAttempts", 5);
			minRequiredPasswordLength = GetIntValue(config, "minRequiredPasswordLength", 1);
			minRequiredNonAlphanumericCharacters = GetIntValue(config, "minRequiredNonalphanumericCharacters", 0);
		}

		private static int GetIntValue(NameValueCollection config, string key, int defaultValue)
		{
			int value;
			return int.TryParse(config[key], out value) ? value : defaultValue;
		}

		#region IMembershipProvider members

		public bool CanManageUsers
		{
			get { return true; }
		}

		public bool AllowLogin(string userName)
		{
			return true;
		}

		public string GetUserNameForFiltering(string name)
		{
			// Wraps the text in LIKE wildcards, so "ann" gives "%ann%". FindUsersByName passes its
			// pattern to LIKE unchanged.
			return "%" + name + "%";
		}

		#endregion

		#region Database access

		private static T Execute<T>(string sql, Func<DbCommand, T> action, params object[] values)
		{
			using (var db = new DataHelper())
			using (var command = db.CreateCommand(sql, values))
			{
				// The connection is opened before the callback, which only runs the command. The
				// command and DataHelper are disposed when the callback returns.
				db.Connection.Open();
				return action(command);
			}
		}

		private static int ExecuteNonQuery(string sql, params object[] values)
		{
			return Execute(sql, command => command.ExecuteNonQuery(), values);
		}

		private MembershipUser ReadUser(IDataRecord reader)
		{
			// Null dates become DateTime.MinValue. The last login date, column 6, also fills the
			// last activity date, and no password question or comment is read.
			Func<int, DateTime> getDate = index => reader.IsDBNull(index) ? DateTime.MinValue : reader.GetDateTime(index);
			return new MembershipUser(Name, reader.GetString(1), reader.GetGuid(0), reader.IsDBNull(2) ? null : reader.GetString(2),
				null, null, reader.GetBoolean(3), reader.GetBoolean(4), getDate(5), getDate(6), getDate(6), getDate(7), getDate(8));
		}

		private MembershipUserCollection ReadUsers(string where, int pageIndex, int pageSize, out int totalRecords, params object[] values)
		{
			// The count and the page are two separate queries. Both use the same where text, with
			// the values filling @p0, @p1 and so on in order.
			totalRecords = Execute("SELECT COUNT(*) FROM [Memberships] WHERE " + where, command => Convert.ToInt32(command.ExecuteScalar()), values);

			var users = new MembershipUserCollection();
			// The page starts after pageIndex × pageSize rows in user name order: pageIndex 2 with
			// pageSize 25 skips 50 rows and returns rows 51–75.
			Execute(string.Format("SELECT {0} FROM [Memberships] WHERE {1} ORDER BY [UserName] OFFSET {2} ROWS FETCH NEXT {3} ROWS ONLY",
				UserFields, where, pageIndex * pageSize, pageSize), command =>
				{
					using (var reader = command.ExecuteReader())
						while (reader.Read())
							users.Add(ReadUser(reader));
					return users;
				}, values);
			return users;
		}

		private MembershipUser FindUser(string where, params object[] values)
		{
			return Execute(string.Format("SELECT {0} FROM [Memberships] WHERE {1}", UserFields, where), command =>
				{
					using (var reader = command.ExecuteReader())
						return reader.Read() ? ReadUser(reader) : null;
				}, values);
		}

		#endregion

		#region Passwords

		private static string HashPassword(string password, byte[] salt)
		{
			using (var deriveBytes = new Rfc2898DeriveBytes(password, salt, HashIterations))
				return Convert.ToBase64String(deriveBytes.GetBytes(32));
		}

		private bool CheckPassword(string userName, string password, bool countFailure)
		{
			// The row is copied into an object array, so the connection is closed before hashing
			// and before any update.
			var stored = Execute("SELECT [PasswordHash], [PasswordSalt], [IsLockedOut], [IsApproved], [FailedPasswordAttempts] FROM [Memberships] WHERE [ApplicationName] = @p0 AND [UserName] = @p1",
				command =>
				{
					using (var reader = command.ExecuteReader())
						return reader.Read() ? new object[] { reader.GetString(0), reader.GetString(1), reader.GetBoolean(2), reader.GetBoolean(3), reader.GetInt32(4) } : null;
				}, applicationName, userName);

			// An unknown, locked out or unapproved user fails without a failed attempt being
			// counted.
			if (stored == null || (bool)stored[2] || !(bool)stored[3])
				return false;

			// A null password is hashed as the empty string with the stored salt. A match resets
			// the counter and records the local time as the last login.
			if (HashPassword(password ?? string.Empty, Convert.FromBase64String((string)stored[1])) == (string)stored[0])
			{
				ExecuteNonQuery("UPDATE [Memberships] SET [FailedPasswordAttempts] = 0, [LastLoginDate] = @p2 WHERE [ApplicationName] = @p0 AND [UserName] = @p1",
					applicationName, userName, DateTime.Now);
				return true;
			}

			if (countFailure)
			{
				// With maxInvalidPasswordAttempts at 5, a stored 3 becomes 4 and is saved. A
				// stored 4 becomes 5, which locks the account, saves the counter as 0 and sets
				// LastLockoutDate. A failure that does not lock writes null to LastLockoutDate.
				int failures = (int)stored[4] + 1;
				bool lockOut = failures >= maxInvalidPasswordAttempts;
				ExecuteNonQuery("UPDATE [Memberships] SET [FailedPasswordAttempts] = @p2, [IsLockedOut] = @p3, [LastLockoutDate] = @p4 WHERE [ApplicationName] = @p0 AND [UserName] = @p1",
					applicationName, userName, lockOut ? 0 : failures, lockOut, lockOut ? (object)DateTime.Now : null);
			}
			return false;
		}

		private bool IsValidPassword(string password)
		{
			return MembershipHelper.MeetsPasswordRules(this, password);
		}

		private bool SetPassword(string userName, string password)
		{
			var salt = new byte[SaltSize];
			// Each password gets a fresh 16-byte salt from the cryptographic generator, so equal
			// passwords give different hashes.
			using (var random = new RNGCryptoServiceProvider())
				random.GetBytes(salt);

			// Returns false when no row has this application name and user name.
			return ExecuteNonQuery("UPDATE [Memberships] SET [PasswordHash] = @p2, [PasswordSalt] = @p3, [LastPasswordChangedDate] = @p4 WHERE [ApplicationName] = @p0 AND [UserName] = @p1",
				applicationName, userName, HashPassword(password, salt), Convert.ToBase64String(salt), DateTime.Now) > 0;
		}

		#endregion

		#region MembershipProvider members

		public override string ApplicationName
		{
			get { return applicationName; }
			set { applicationName = value; }
		}

		public override bool EnablePasswordReset { get { return true; } }
		public override bool EnablePasswordRetrieval { get { return false; } }
		public override int MaxInvalidPasswordAttempts { get { return maxInvalidPasswordAttempts; } }
		public override int MinRequiredNonAlphanumericCharacters { get { return minRequiredNonAlphanumericCharacters; } }
		public override int MinRequiredPasswordLength { get { return minRequiredPasswordLength; } }
		/// <summary>
		/// Failures are counted with no time window. Only a successful login, a lockout or
		/// UnlockUser sets the counter back to 0.
		/// </summary>
		public override int PasswordAttemptWindow { get { return 0; } }
		public override MembershipPasswordFormat PasswordFormat { get { return MembershipPasswordFormat.Hashed; } }
		public override string PasswordStrengthRegularExpression { get { return string.Empty; } }
		public override bool RequiresQuestionAndAnswer { get { return false; } }
		public override bool RequiresUniqueEmail { get { return false; } }

		public override MembershipUser CreateUser(string username, string password, string email, string passwordQuestion,
			string passwordAnswer, bool isApproved, object providerUserKey, out MembershipCreateStatus status)
		{
			if (string.IsNullOrEmpty(username))
			{
				status = MembershipCreateStatus.InvalidUserName;
				return null;
			}
			if (!IsValidPassword(password))
			{
				status = MembershipCreateStatus.InvalidPassword;
				return null;
			}
			// Because of this order, an invalid password is reported before a duplicate name.
			if (GetUser(username, false) != null)
			{
				status = MembershipCreateStatus.DuplicateUserName;
				return null;
			}

			// A Guid key is used as given; any other key, null included, gets a new Guid.
			var id = providerUserKey is Guid ? (Guid)providerUserKey : Guid.NewGuid();
			// The row is inserted with an empty hash and salt, and SetPassword fills them in a
			// separate statement whose result is not checked.
			ExecuteNonQuery("INSERT INTO [Memberships] ([Id], [ApplicationName], [UserName], [Email], [PasswordHash], [PasswordSalt], [IsApproved], [IsLockedOut], [FailedPasswordAttempts], [CreationDate]) VALUES (@p0, @p1, @p2, @p3, '', '', @p4, @p5, 0, @p6)",
				id, applicationName, username, email, isApproved, false, DateTime.Now);
			SetPassword(username, password);

			status = MembershipCreateStatus.Success;
			return GetUser(username, false);
		}

		public override bool DeleteUser(string username, bool deleteAllRelatedData)
		{
			// deleteAllRelatedData is not used; the result is true when a row was removed.
			return ExecuteNonQuery("DELETE FROM [Memberships] WHERE [ApplicationName] = @p0 AND [UserName] = @p1", applicationName, username) > 0;
		}

		public override MembershipUser GetUser(string username, bool userIsOnline)
		{
			return FindUser("[ApplicationName] = @p0 AND [UserName] = @p1", applicationName, username);
		}

		public override MembershipUser GetUser(object providerUserKey, bool userIsOnline)
		{
			// A key that is not a Guid is parsed from its string form. Unlike the lookups by name,
			// this lookup does not filter on the application name.
			return FindUser("[Id] = @p0", providerUserKey is Guid ? providerUserKey : new Guid(providerUserKey.ToString()));
		}

		public override MembershipUserCollection GetAllUsers(int pageIndex, int pageSize, out int totalRecords)
		{
			return ReadUsers("[ApplicationName] = @p0", pageIndex, pageSize, out totalRecords, applicationName);
		}

		public override MembershipUserCollection FindUsersByName(string usernameToMatch, int pageIndex, int pageSize, out int totalRecords)
		{
			return ReadUsers("[ApplicationName] = @p0 AND [UserName] LIKE @p1", pageIndex, pageSize, out totalRecords, applicationName, usernameToMatch);
		}

		public override bool ValidateUser(string username, string password)
		{
			return CheckPassword(username, password, true);
		}

		public override bool ChangePassword(string username, string oldPassword, string newPassword)
		{
			// The new password's rules are checked first, so a new password that breaks them fails
			// without a failure being counted against the old one.
			if (!IsValidPassword(newPassword) || !CheckPassword(username, oldPassword, true))
				return false;

			return SetPassword(username, newPassword);
		}

		public override string ResetPassword(string username, string answer)
		{
			// The generated password has at least 10 characters, or more if the minimum length is
			// higher; the answer is not used.
			string password = Membership.GeneratePassword(Math.Max(minRequiredPasswordLength, 10), minRequiredNonAlphanumericCharacters);
			if (!SetPassword(username, password))
				throw new ProviderException("The user could not be found.");
			return password;
		}

		public override bool UnlockUser(string userName)
		{
			// Clears the lockout and the failure counter but leaves LastLockoutDate as it is.
			return ExecuteNonQuery("UPDATE [Memberships] SET [IsLockedOut] = @p2, [FailedPasswordAttempts] = 0 WHERE [ApplicationName] = @p0 AND [UserName] = @p1",
				applicationName, userName, false) > 0;
		}

		public override void UpdateUser(MembershipUser user)
		{
			// Writes only Email and IsApproved, to the row matched by the user's name in this
			// application.
			ExecuteNonQuery("UPDATE [Memberships] SET [Email] = @p2, [IsApproved] = @p3 WHERE [ApplicationName] = @p0 AND [UserName] = @p1",
				applicationName, user.UserName, user.Email, user.IsApproved);
		}

		public override bool ChangePasswordQuestionAndAnswer(string username, string password, string newPasswordQuestion, string newPasswordAnswer)
		{
			// Question and answer changes, e-mail lookups, online counts and password retrieval
			// all throw NotSupportedException.
			throw new NotSupportedException();
		}

		public override MembershipUserCollection FindUsersByEmail(string emailToMatch, int pageIndex, int pageSize, out int totalRecords)
		{
			throw new NotSupportedException();
		}

		public override int GetNumberOfUsersOnline()
		{
			throw new NotSupportedException();
		}

		public override string GetPassword(string username, string answer)
		{
			throw new NotSupportedException();
		}

		public override string GetUserNameByEmail(string email)
		{
			throw new NotSupportedException();
		}

		#endregion
	}
}
