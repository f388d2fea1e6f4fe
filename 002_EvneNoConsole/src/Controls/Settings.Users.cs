/*
 * Backs the users and roles administration panel. On the first request, the toolbar buttons are
 * shown according to the caller's permissions. The users store refresh pages through membership
 * users into UserItem rows that flag the admin and locked accounts. Before the store applies a
 * change, deleted rows are removed through MembershipHelper and the store's own change is always
 * cancelled. The Ajax methods and the unlock handler act on a single user name sent from the
 * client.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Security;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Web;

namespace EvneNo.Console.Controls
{
	[AjaxMethodProxyID( IDMode=AjaxMethodProxyIDMode.IdAliasOnly, Alias="SettingsUsers" )]
	public class SettingsUsers : UserControl
	{
		protected Coolite.Ext.Web.Store usersStore;
		protected Coolite.Ext.Web.Store rolesStore;
		protected Coolite.Ext.Web.Panel ctl184;
		protected Coolite.Ext.Web.GridPanel usersGrid;
		protected Coolite.Ext.Web.TextField filterTextField;
		protected Coolite.Ext.Web.Toolbar usersToolbar;
		protected Coolite.Ext.Web.Button addUserButton;
		protected Coolite.Ext.Web.Button removeUserButton;
		protected Coolite.Ext.Web.Button changePasswordButton;
		protected Coolite.Ext.Web.Button unlockUserButton;
		protected Coolite.Ext.Web.Panel ctl179;
		protected Coolite.Ext.Web.GridPanel rolesGrid;

		/// <summary>
		/// Page load event.
		/// </summary>
		protected void Page_Load( object sender, EventArgs e )
		{
			// Button visibility is set only on the initial request, not on postbacks.
			if ( !IsPostBack )
			{
				// When the provider cannot manage users, the whole toolbar is hidden whatever
				// permissions the caller has.
				if ( MembershipHelper.MembershipProvider.CanManageUsers )
				{
					Authorization authorization = WebHelper.Authorization;

					addUserButton.Visible = authorization.Check( Permission.AddUser );
					removeUserButton.Visible = authorization.Check( Permission.RemoveUser );
					// One button covers both password permissions, so holding either one shows it.
					changePasswordButton.Visible = authorization.Check( Permission.SetUserPassword ) ||
						authorization.Check( Permission.ChangeUserPassword );
					unlockUserButton.Visible = authorization.Check( Permission.UnlockUser );

					// This runs after all four buttons have their visibility set, so the helper
					// sees their final state.
					CooliteHelper.UpdateToolBarVisibility( usersToolbar );
				}
				else
				{
					usersToolbar.Visible = false;
				}
			}
		}

		/// <summary>
		/// Gets roles store data.
		/// </summary>
		protected void RolesStoreOnRefreshData( object sender, StoreRefreshDataEventArgs e )
		{
			try
			{
				rolesStore.DataSource = SecurityDataHandler.GetRolesData();
				rolesStore.DataBind();
			}
			catch ( Exception ex )
			{
				ExceptionHelper.HandleException( ex, true );
			}
		}

		/// <summary>
		/// Gets the user from the event arguments.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		/// <param name="name">Name of the user.</param>
		/// <returns>The <see cref="MembershipUser"/> object.</returns>
		/// <exception cref="InformationException">When the user is not found.</exception>
		public static MembershipUser GetUser( AjaxEventArgs e, out string name )
		{
			// The name comes from the "user" extra parameter of the Ajax event.
			name = e.ExtraParams[ "user" ];

			if ( !String.IsNullOrEmpty( name ) )
			{
				// Passing false asks the membership provider not to update the user's
				// last-activity time during the lookup.
				MembershipUser user = Membership.GetUser( name, false );

				if ( user != null )
				{
					return user;
				}
			}

			// A null or empty name and a name with no matching user both end here.
			throw new InformationException( "The user '{0}' was not found in the database.", name );
		}

		/// <summary>
		/// Unlock user button click event.
		/// </summary>
		protected void UnlockUserButtonOnClick( object sender, AjaxEventArgs e )
		{
			string name;
			// GetUser runs before the try, so its not-found exception is not passed to
			// CooliteHelper.HandleException in this handler.
			MembershipUser membershipUser = GetUser( e, out name );

			try
			{
				WebHelper.Authorization.Verify( Permission.UnlockUser );

				// A user who is not locked is left as is, and the handler completes without an
				// error.
				if ( membershipUser.IsLockedOut )
				{
					if ( !membershipUser.UnlockUser() )
					{
						throw new InformationException( "Unlocking of the '{0}' user was unsuccessful.", name );
					}
				}
			}
			catch ( Exception ex )
			{
				CooliteHelper.HandleException( ex, e );
			}
		}

		#region UserItem class
		/// <summary>
		/// This is the row shape bound to usersStore and read back from the store's change data in
		/// UsersStoreOnBeforeChanged.
		/// </summary>
		private class UserItem
		{
			public string Name
			{
				get;
				set;
			}

			public bool IsAdmin
			{
				get;
				set;
			}

			public bool IsLocked
			{
				get;
				set;
			}
		}
		#endregion UserItem class

		#region Users Store Events
		/// <summary>
		/// Occurs when users store data is refreshed.
		/// </summary>
		protected void UsersStoreOnRefreshData( object sender, StoreRefreshDataEventArgs e )
		{
			// The list is created outside the permission check, so a caller who cannot manage
			// users gets an empty store.
			List<UserItem> users = new List<UserItem>();

			try
			{
				if ( PermissionsHelper.CanManageUsers( WebHelper.Authorization ) )
				{
					string adminName = MembershipHelper.AdminUserName;
					// An empty admin name disables the admin flag. Otherwise the name comparison
					// ignores case, so an admin name of "Admin" marks the user "admin".
					bool checkAdmin = !String.IsNullOrEmpty( adminName );

					StoreRefreshInfo info = new StoreRefreshInfo( e );

					int totalRecords = 0;
					MembershipUserCollection membershipUsers;

					// Page index and limit come from the store request. The out count gives the
					// total number of matches for the pager, not the page size.
					if( info.HasFilter )
					{
						membershipUsers =
							Membership.FindUsersByName(
								MembershipHelper.MembershipProvider.GetUserNameForFiltering( info.Filter ),
								info.PageIndex, info.Limit, out totalRecords );
					}
					else
					{
						membershipUsers = Membership.GetAllUsers( info.PageIndex, info.Limit, out totalRecords );
					}

					info.Total = totalRecords;

					foreach( MembershipUser user in membershipUsers )
					{
						users.Add( new UserItem
                        {
                        	Name = user.UserName,
                        	IsAdmin = checkAdmin && String.Compare( user.UserName, adminName, true ) == 0,
                        	IsLocked = user.IsLockedOut
                        } );
					}
				}

				usersStore.DataSource = users;
				usersStore.DataBind();
			}
			catch ( Exception ex )
			{
				ExceptionHelper.HandleException( ex, true );
			}
		}

		/// <summary>
		/// Occurs before users store data is changed.
		/// </summary>
		protected void UsersStoreOnBeforeChanged( object sender, BeforeStoreChangedEventArgs e )
		{
			try
			{
				PermissionsHelper.VerifyManageUsersPermission( Permission.RemoveUser );

				// Only Deleted entries are acted on; added or edited rows are ignored.
				var changes = e.DataHandler.ObjectData<UserItem>();

				using ( DataHelper db = new DataHelper() )
				{
					// The first admin row or failed removal throws and stops the loop, while users
					// removed earlier in the loop stay removed.
					foreach ( UserItem user in changes.Deleted )
					{
						if( user.IsAdmin )
						{
							throw new InformationException( "The admin user cannot be removed." );
						}

						if ( !MembershipHelper.RemoveUser( db, user.Name ) )
						{
							throw new InformationException( "The user could not be removed." );
						}
					}
				}
			}
			catch ( Exception ex )
			{
				ExceptionHelper.HandleException( ex, true );
			}
			finally
			{
				// The cancel is set even on success or error, so the store never applies the
				// submitted change itself.
				e.Cancel = true;
			}
		}
		#endregion Users Store Events

		#region Ajax Methods
		/// <summary>
		/// Returns a list of roles for the specified user.
		/// </summary>
		/// <param name="name">The user name.</param>
		/// <returns>An array of role names.</returns>
		[AjaxMethod]
		public string[] GetRolesForUser( string name )
		{
			try
			{
				if ( WebHelper.Authorization.Check( Permission.AssignUserRoles ) )
				{
					// Only role names are returned. Null is returned when the caller lacks the
					// permission or when an exception is handled.
					return MembershipHelper.GetUserRoles( name ).Select( info => { return info.Name; } ).ToArray();
				}
			}
			catch ( Exception ex )
			{
				ExceptionHelper.HandleException( ex );
			}

			return null;
		}

		/// <summary>
		/// Updates the user's membership in the specified role.
		/// </summary>
		/// <param name="userName">The user name.</param>
		/// <param name="roleName">The role name.</param>
		/// <param name="add">Whether this is an add or a remove.</param>
		[AjaxMethod]
		public void UpdateUserInRole( string userName, string roleName, bool add )
		{
			try
			{
				PermissionsHelper.VerifyPermission( Permission.AssignUserRoles );

				// The add flag selects between adding the user to the role and removing them from
				// it.
				if ( add )
				{
					MembershipHelper.AddUserToRole( userName, roleName );
				}
				else
				{
					MembershipHelper.RemoveUserFromRole( userName, roleName );
				}
			}
			catch ( Exception ex )
			{
				ExceptionHelper.HandleException( ex, true );
			}
		}
		#endregion Ajax Methods
	}
}
