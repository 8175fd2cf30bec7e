/*
 * Adapts any extension object to a fixed set of configuration-page calls. The constructor uses
 * reflection once to look up its public parameterless methods by name, and each wrapper method
 * forwards to the method it found. Where the extension lacks a method, the boolean steps return
 * true, CreatePage returns null and the void steps do nothing. QuickSetButtonConfig's LoadPage
 * fills controls that its CreatePage builds, so CreatePage must be invoked first.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

namespace LorlaVel.POSConnector
{
	public class ExtensionConfiguration
	{
		private string _title;
		private object _extensionObject;
		private MethodInfo _validateConfiguration;
		private MethodInfo _createPage;
		private MethodInfo _loadPage;
		private MethodInfo _enableOK;
		private MethodInfo _validateOK;
		private MethodInfo _processOK;
		private MethodInfo _processCancel;

		public ExtensionConfiguration(string title, object extensionObject)
		{
			_title = title;
			_extensionObject = extensionObject;

			// GetType gives the runtime type, so methods declared on the concrete class are found;
			// a null extension object throws here.
			Type extensionType = _extensionObject.GetType();

			// Type.EmptyTypes matches only overloads without parameters; a same-named method
			// taking arguments is not found, and the field stays null.
			_validateConfiguration = extensionType.GetMethod("ValidateConfiguration", Type.EmptyTypes);
			_createPage = extensionType.GetMethod("CreatePage", Type.EmptyTypes);
			_loadPage = extensionType.GetMethod("LoadPage", Type.EmptyTypes);
			_enableOK = extensionType.GetMethod("EnableOK", Type.EmptyTypes);
			_validateOK = extensionType.GetMethod("ValidateOK", Type.EmptyTypes);
			_processOK = extensionType.GetMethod("ProcessOK", Type.EmptyTypes);
			_processCancel = extensionType.GetMethod("ProcessCancel", Type.EmptyTypes);
		}

		public bool ValidateConfiguration()
		{
			if (_validateConfiguration == null)
				return true;

			// The cast needs the method to return bool. An exception thrown inside the method
			// reaches the caller wrapped in a TargetInvocationException.
			return (bool) _validateConfiguration.Invoke(_extensionObject, null);
		}

		public TabPage CreatePage()
		{
			if (_createPage == null)
				return null;

			return (TabPage) _createPage.Invoke(_extensionObject, null);
		}

		public void LoadPage()
		{
			if (_loadPage == null)
				return;

			_loadPage.Invoke(_extensionObject, null);
		}

		public bool EnableOK()
		{
			if (_enableOK == null)
				return true;

			return (bool) _enableOK.Invoke(_extensionObject, null);
		}

		public bool ValidateOK()
		{
			if (_validateOK == null)
				return true;

			return (bool) _validateOK.Invoke(_extensionObject, null);
		}

		public bool ProcessOK()
		{
			if (_processOK == null)
				return true;

			return (bool) _processOK.Invoke(_extensionObject, null);
		}

		public void ProcessCancel()
		{
			if (_processCancel == null)
				return;

			_processCancel.Invoke(_extensionObject, null);
		}

		public string Title
		{
			get { return _title; }
		}

		public object ExtensionObject
		{
			get { return _extensionObject; }
		}
	}
}
