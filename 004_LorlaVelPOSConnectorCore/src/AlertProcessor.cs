using lorlaVel.Utilities;
using LorlaVel.VSFramework.OrderProcessing;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Class used to process Alerts for clubs configured to use lorlaVel's Notification Service
    /// </summary>
    public class AlertProcessor
    {
        #region Private Members

        private readonly ILoyaltyClient _client;

        #endregion

        #region Windows Controls

        /// <summary>
        /// Gets or sets the parent form for displaying notifications
        /// </summary>
        public Form Parent { get; set; }

        /// <summary>
        /// Gets or sets the application's status bar
        /// </summary>
        public StatusStrip StatusBar { get; set; }

        /// <summary>
        /// Gets or sets the application's Status Label
        /// </summary>
        public ToolStripLabel StatusLabel { get; set; }

        /// <summary>
        /// Gets or sets the application's Progress Bar
        /// </summary>
        public ToolStripProgressBar ProgressBar { get; set; }

        /// <summary>
        /// Gets or sets the action to take when the dialog is complete
        /// </summary>
        public Action DialogComplete { get; set; }

        public AlertProcessor(ILoyaltyClient client)
        {
            Guard.NotNull(client, nameof(client));
            _client = client;
        }

        #endregion

        #region Progress

        /// <summary>
        /// Displays the progress bar and updates the status
        /// </summary>
        /// <param name="status">Status text</param>
        private void ShowProgress(String status)
        {
            // && binds tighter than ||, so this returns when either the progress bar or the status
            // label exists and has been disposed. Touching a disposed control would throw, which
            // can happen if the form closes while the fetch is still running.
            if (ProgressBar != null && ProgressBar.IsDisposed || StatusLabel != null && StatusLabel.IsDisposed)
                return;

            // Without a status bar nothing is shown, even when the progress bar and label are set.
            // The label and bar are each optional on their own.
            if (StatusBar == null)
                return;

            if (ProgressBar != null)
            {
                ProgressBar.Enabled = true;
                ProgressBar.Visible = true;
            }

            if (StatusLabel != null)
            {
                StatusLabel.Text = status;
                StatusLabel.Visible = true;
            }
        }

        /// <summary>
        /// Hides the progress bar
        /// </summary>
        private void HideProgress()
        {
            // Same disposed-control check as in ShowProgress. HideProgress runs from a finally
            // block, so an exception here would replace the fetch's own result or error.
            if (ProgressBar != null && ProgressBar.IsDisposed || StatusLabel != null && StatusLabel.IsDisposed)
                return;

            // Mirrors ShowProgress: when no status bar is set, nothing was shown, so there is
            // nothing to hide.
            if (StatusBar == null)
                return;

            if (ProgressBar != null)
            {
                ProgressBar.Enabled = false;
                ProgressBar.Visible = false;
            }

            if (StatusLabel != null)
            {
                // The label is cleared as well as hidden, so stale status text does not come back
                // the next time it is made visible.
                StatusLabel.Text = "";
                StatusLabel.Visible = false;
            }
        }

        #endregion

        #region Actions

        /// <summary>
        /// Process the alerts for the specified loyalty ID
        /// </summary>
        /// <param name="customerId">ID entered at the register</param>
        public async Task ProcessAsync(Int32 customerId)
        {
            // Any exception from the fetch, from building or showing a dialog, or from
            // DialogComplete ends up in the message box below. In that case DialogComplete is not
            // reached, so the caller gets no completion call after a failure.
            try
            {
                //* Get active notification info from the loyalty web services
                var notifications = await GetNotifications(customerId, CancellationToken.None);

                // One dialog instance is reused for every alert and disposed once after the loop.
                // If the list is empty, no dialog is shown, but DialogComplete still runs.
                using (var dialog = new AlertNotificationForm(_client))
                {
                    // Send notification to screen
                    foreach (var notification in notifications)
                    {
                        // The dialog's properties are overwritten for each alert, so all of them
                        // must be set before each ShowDialog call. None may be left over from the
                        // previous alert.
                        dialog.NotificationId = notification.Id;
                        dialog.AlertTitle = GetTitleFromType(notification.AlertType);
                        dialog.AlertMessage = BuildMessage(notification);
                        // ShowDialog blocks until the user closes the dialog. Alerts therefore
                        // appear one at a time, in the order the service returned them.
                        dialog.ShowDialog(Parent);
                    }
                }

                //* Notify caller that dialog is complete
                DialogComplete();
            }
            catch (Exception ex)
            {
                // Only the exception's message is shown to the user. The exception itself goes no
                // further, so ProcessAsync completes normally for its caller.
                MessageBox.Show(String.Format("Search for notifications failed.  {0}", ex.Message), "lorlaVel - Alert Notification", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Get notification for the specified customer ID
        /// </summary>
        /// <param name="customerId">ID of the loyalty customer</param>
        /// <param name="token">The cancellation token for the task</param>
        private async Task<IEnumerable<AlertNotification>> GetNotifications(Int32 customerId, CancellationToken token)
        {
            // Progress is shown before the await, so it is visible for the whole duration of the
            // service call.
            ShowProgress(String.Format("Checking for alert notifications for '{0}'...", customerId));

            // The await sits inside the try, so the finally runs only after the call completes.
            // Progress is hidden on success, on failure and on cancellation alike.
            try
            {
                return await _client.LegacyService.GetActiveAlertNotificationsAsync(customerId, token); 
            }
            finally
            {
                HideProgress();
            }
        }

        /// <summary>
        /// Get the title of the alert from the specified alert type
        /// </summary>
        /// <param name="type">Notification type</param>
        private String GetTitleFromType(AlertNotification.AlertTypes type)
        {
            // Maps each alert type to the title shown on the dialog.
            switch (type)
            {
                case AlertNotification.AlertTypes.Birthday:
                    return "Birthday";
                case AlertNotification.AlertTypes.ConnectorIssue:
                    return "Connector Issue";
                case AlertNotification.AlertTypes.Custom:
                    return "Custom";
                case AlertNotification.AlertTypes.CustomerReminder:
                    return "Customer Reminder";
                case AlertNotification.AlertTypes.ExpiredPayment:
                    return "Expired Payment Method";
                case AlertNotification.AlertTypes.MembershipChange:
                    return "Membship Status Change";
                case AlertNotification.AlertTypes.NewOrder:
                    return "New Order";
                case AlertNotification.AlertTypes.ProblemOrder:
                    return "Problem Order";
                case AlertNotification.AlertTypes.VisitLimit:
                    return "Visit Limit";
                case AlertNotification.AlertTypes.UpdatedCreditCard:
                    return "Updated Credit Card";
                case AlertNotification.AlertTypes.UpdatedShipping:
                    return "Updated Shipping Address";
                default:
                    // Types without a case here fall back to the enum member's name, so a newly
                    // added type still gets a title.
                    return type.ToString();
            }
        }

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notification">Notification received</param>
        private String BuildMessage(AlertNotification notification)
        {
            // Picks the payload parser that matches the alert type. Each parser expects the XML
            // root and elements of its own notification class.
            switch (notification.AlertType)
            {
                case AlertNotification.AlertTypes.Birthday:
                    return BuildBirthdayNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.ExpiredPayment:
                    return BuildExpiredMethodNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.NewOrder:
                    return BuildNewOrderNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.ProblemOrder:
                    return BuildProblemOrderNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.MembershipChange:
                    return BuildMembershipStatusChangeNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.VisitLimit:
                    return BuildVisitLimitNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.UpdatedCreditCard:
                    return BuildUpdatedCreditCardNotification(notification.NotificationXml);
                case AlertNotification.AlertTypes.UpdatedShipping:
                    return BuildUpdatedShippingAddressNotification(notification.NotificationXml);
                default:
                    // ConnectorIssue, Custom, CustomerReminder and any other type without a case
                    // here show the payload unchanged. A null payload therefore shows an empty
                    // message.
                    return notification.NotificationXml; // Leave this alone to see which notifications are not being parsed
            }
        }

        #endregion

        #region Notifications

        #region Birthday Notification

        /// <summary>
        /// The XmlType name matches the class name, so the payload root element must be named
        /// BirthdayNotification. Elements missing from the payload leave their defaults: 0 for
        /// Int32, null for String and DateTime.MinValue for DateTime.
        /// </summary>
        [XmlType("BirthdayNotification")]
        public class BirthdayNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private DateTime _birthdate;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the birthdate fo the customer
            /// </summary>
            [XmlElement]
            public DateTime Birthdate
            {
                get { return _birthdate; }
                set { _birthdate = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer BirthdayNotificationSerializer
        {
            get
            {
                // The serializer is built on first use and then reused for every later birthday
                // alert.
                if (_birthdayNotificationSerializer == null)
                    _birthdayNotificationSerializer = new XmlSerializer(typeof(BirthdayNotification));
                return _birthdayNotificationSerializer;
            }
        }
        static XmlSerializer _birthdayNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildBirthdayNotification(String notificationXml)
        {
            try
            {
                // A null payload makes StringReader throw, which lands in the catch below. The
                // result is the error text with nothing appended after it.
                var reader = new StringReader(notificationXml);
                var notification = (BirthdayNotification)BirthdayNotificationSerializer.Deserialize(reader);
                // If Deserialize returns null, the raw payload is shown unchanged.
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // .Date drops the time part, and "m" is the month/day pattern of the current
                // culture, so the year is never shown. For example, a birthdate of 1980-03-14
                // gives "Customer's birthday is March 14." under en-US.
                message.AppendFormat("Customer's birthday is {0}.", notification.Birthdate.Date.ToString("m"));
                return message.ToString();
            }
            catch (Exception ex)
            {
                // Malformed XML, a wrong root element or a value that cannot be parsed, such as
                // non-numeric text in an Int32 element or a bad date, all end up here. The error
                // text comes first and the raw payload follows on the next line, so the cashier
                // still sees the content.
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region Expired Payment Method Notification

        /// <summary>
        /// The root element must be ExpiredMethodNotification. ExpirationDate is a String, so
        /// whatever text the service sends is accepted and shown without any date parsing.
        /// </summary>
        [XmlType("ExpiredMethodNotification")]
        public class ExpiredMethodNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private String _expiration;
            private String _title;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the expiration date of the paymenet method
            /// </summary>
            [XmlElement]
            public String ExpirationDate
            {
                get { return _expiration; }
                set { _expiration = value; }
            }

            /// <summary>
            /// Gets or sets the title of the paymenet method
            /// </summary>
            [XmlElement]
            public String Title
            {
                get { return _title; }
                set { _title = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer ExpiredMethodNotificationSerializer
        {
            // Built once on first use and reused for every later expired-payment alert.
            get
            {
                if (_expiredMethodNotificationSerializer == null)
                    _expiredMethodNotificationSerializer = new XmlSerializer(typeof(ExpiredMethodNotification));
                return _expiredMethodNotificationSerializer;
            }
        }
        static XmlSerializer _expiredMethodNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildExpiredMethodNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                // Any deserialization failure falls through to the catch, which shows the error
                // text and the raw payload.
                var notification = (ExpiredMethodNotification)ExpiredMethodNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // Title and ExpirationDate are inserted exactly as received. A missing element
                // leaves an empty spot in the sentence, for example "Customer's payment method ''
                // expired ."
                message.AppendFormat("Customer's payment method '{0}' expired {1}.", notification.Title, notification.ExpirationDate);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region New Order Notification

        /// <summary>
        /// The root element must be NewOrderNotification. Only OrderId reaches the message, and it
        /// stays 0 if that element is absent.
        /// </summary>
        [XmlType("NewOrderNotification")]
        public class NewOrderNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private Int32 _orderId;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the ID of the order
            /// </summary>
            [XmlElement]
            public Int32 OrderId
            {
                get { return _orderId; }
                set { _orderId = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer NewOrderNotificationSerializer
        {
            // Built once on first use and reused for every later new-order alert.
            get
            {
                if (_newOrderNotificationSerializer == null)
                    _newOrderNotificationSerializer = new XmlSerializer(typeof(NewOrderNotification));
                return _newOrderNotificationSerializer;
            }
        }
        static XmlSerializer _newOrderNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildNewOrderNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                var notification = (NewOrderNotification)NewOrderNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // The order ID is formatted with the current culture, for example "Customer's new
                // order 1042 has been received."
                message.AppendFormat("Customer's new order {0} has been received.", notification.OrderId);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region Problem Order Notification

        /// <summary>
        /// The root element must be ProblemOrderNotification. OrderId and Problem are the only
        /// fields shown.
        /// </summary>
        [XmlType("ProblemOrderNotification")]
        public class ProblemOrderNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private Int32 _orderId;
            private String _problem;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the ID of the order
            /// </summary>
            [XmlElement]
            public Int32 OrderId
            {
                get { return _orderId; }
                set { _orderId = value; }
            }

            /// <summary>
            /// Gets or sets the problem that occurred with the order
            /// </summary>
            [XmlElement]
            public String Problem
            {
                get { return _problem; }
                set { _problem = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer ProblemOrderNotificationSerializer
        {
            // Built once on first use and reused for every later problem-order alert.
            get
            {
                if (_problemOrderNotificationSerializer == null)
                    _problemOrderNotificationSerializer = new XmlSerializer(typeof(ProblemOrderNotification));
                return _problemOrderNotificationSerializer;
            }
        }
        static XmlSerializer _problemOrderNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildProblemOrderNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                var notification = (ProblemOrderNotification)ProblemOrderNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // The sentence always ends with a period after the Problem text. Problem "Card
                // declined" on order 77 gives "Customer's order 77 has a problem. Card declined."
                message.AppendFormat("Customer's order {0} has a problem. {1}.", notification.OrderId, notification.Problem);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region Membership Status Change Notification

        /// <summary>
        /// The root element must be MembershipStatusChangeNotification. ClubName and Status are
        /// free text and are shown as sent.
        /// </summary>
        [XmlType("MembershipStatusChangeNotification")]
        public class MembershipStatusChangeNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private String _accountNumber;
            private String _clubName;
            private String _firstName;
            private String _lastName;
            private String _status;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the club name
            /// </summary>
            [XmlElement]
            public String ClubName
            {
                get { return _clubName; }
                set { _clubName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the new status
            /// </summary>
            [XmlElement]
            public String Status
            {
                get { return _status; }
                set { _status = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer MembershipStatusChangeNotificationSerializer
        {
            // Built once on first use and reused for every later membership alert.
            get
            {
                if (_membershipStatusChangeNotificationSerializer == null)
                    _membershipStatusChangeNotificationSerializer = new XmlSerializer(typeof(MembershipStatusChangeNotification));
                return _membershipStatusChangeNotificationSerializer;
            }
        }
        static XmlSerializer _membershipStatusChangeNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildMembershipStatusChangeNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                var notification = (MembershipStatusChangeNotification)MembershipStatusChangeNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // For example, ClubName "Gold" and Status "Cancelled" give "Customer's membership
                // status in 'Gold' has been changed to Cancelled."
                message.AppendFormat("Customer's membership status in '{0}' has been changed to {1}.", notification.ClubName, notification.Status);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region Visit Limit Notification

        /// <summary>
        /// The root element must be VisitLimitNotification. VisitTypeId and VisitLimitType are read
        /// but not used in the message. Any Int32 element holding non-numeric text fails the whole
        /// parse.
        /// </summary>
        [XmlType("VisitLimitNotification")]
        public class VisitLimitNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private Int32 _visitTypeId;
            private String _visitTitle;
            private String _visitCode;
            private Int32 _visitLimitType;
            private Int32 _visitLimit;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the ID of the visit type
            /// </summary>
            [XmlElement]
            public Int32 VisitTypeId
            {
                get { return _visitTypeId; }
                set { _visitTypeId = value; }
            }

            /// <summary>
            /// Gets or sets the title of the visit type
            /// </summary>
            [XmlElement]
            public String VisitTitle
            {
                get { return _visitTitle; }
                set { _visitTitle = value; }
            }

            /// <summary>
            /// Gets or sets the code of the visit type
            /// </summary>
            [XmlElement]
            public String VisitCode
            {
                get { return _visitCode; }
                set { _visitCode = value; }
            }

            /// <summary>
            /// Gets or sets the visit limit type
            /// </summary>
            [XmlElement]
            public Int32 VisitLimitType
            {
                get { return _visitLimitType; }
                set { _visitLimitType = value; }
            }

            /// <summary>
            /// Gets or sets the visit limit
            /// </summary>
            [XmlElement]
            public Int32 VisitLimit
            {
                get { return _visitLimit; }
                set { _visitLimit = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer VisitLimitNotificationSerializer
        {
            // Built once on first use and reused for every later visit-limit alert.
            get
            {
                if (_visitLimitNotificationSerializer == null)
                    _visitLimitNotificationSerializer = new XmlSerializer(typeof(VisitLimitNotification));
                return _visitLimitNotificationSerializer;
            }
        }
        static XmlSerializer _visitLimitNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildVisitLimitNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                var notification = (VisitLimitNotification)VisitLimitNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // For example, a limit of 4 for visit "Tasting" with code "TST" gives "Customer
                // has reached the visit limit of 4 for visit: 'Tasting' (TST)."
                message.AppendFormat("Customer has reached the visit limit of {0} for visit: '{1}' ({2}).", notification.VisitLimit, notification.VisitTitle, notification.VisitCode);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region Updated Credit Card Notification

        /// <summary>
        /// The root element must be UpdatedCreditCardNotification. MethodId is read but not shown.
        /// </summary>
        [XmlType("UpdatedCreditCardNotification")]
        public class UpdatedCreditCardNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private Int32 _methodId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private String _title;
            private String _creditCardMask;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the ID of the method
            /// </summary>
            [XmlElement]
            public Int32 MethodId
            {
                get { return _methodId; }
                set { _methodId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the title of the method
            /// </summary>
            [XmlElement]
            public String Title
            {
                get { return _title; }
                set { _title = value; }
            }

            /// <summary>
            /// Gets or sets the masked number of the credit card affected
            /// </summary>
            [XmlElement]
            public String CreditCardMask
            {
                get { return _creditCardMask; }
                set { _creditCardMask = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer UpdatedCreditCardNotificationSerializer
        {
            // Built once on first use and reused for every later credit card alert.
            get
            {
                if (_updatedCreditCardNotificationSerializer == null)
                    _updatedCreditCardNotificationSerializer = new XmlSerializer(typeof(UpdatedCreditCardNotification));
                return _updatedCreditCardNotificationSerializer;
            }
        }
        static XmlSerializer _updatedCreditCardNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildUpdatedCreditCardNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                var notification = (UpdatedCreditCardNotification)UpdatedCreditCardNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // The card mask is shown exactly as the service sent it. No masking is applied
                // here.
                message.AppendFormat("Customer has updated credit card '{0}' ({1}).", notification.Title, notification.CreditCardMask);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #region Updated Shipping Address Notification

        /// <summary>
        /// The root element must be UpdatedShippingAddressNotification. Only Title reaches the
        /// message, and ShippingId is read but not shown.
        /// </summary>
        [XmlType("UpdatedShippingAddressNotification")]
        public class UpdatedShippingAddressNotification
        {
            #region Property Fields

            private Int32 _customerId;
            private Int32 _shippingId;
            private String _accountNumber;
            private String _firstName;
            private String _lastName;
            private String _title;

            #endregion

            #region Property Definitions

            /// <summary>
            /// Gets or sets the ID of the customer
            /// </summary>
            [XmlElement]
            public Int32 CustomerId
            {
                get { return _customerId; }
                set { _customerId = value; }
            }

            /// <summary>
            /// Gets or sets the ID of the shipping method
            /// </summary>
            [XmlElement]
            public Int32 ShippingId
            {
                get { return _shippingId; }
                set { _shippingId = value; }
            }

            /// <summary>
            /// Gets or sets the account number for the customer
            /// </summary>
            [XmlElement]
            public String AccountNumber
            {
                get { return _accountNumber; }
                set { _accountNumber = value; }
            }

            /// <summary>
            /// Gets or sets the customer's first name
            /// </summary>
            [XmlElement]
            public String FirstName
            {
                get { return _firstName; }
                set { _firstName = value; }
            }

            /// <summary>
            /// Gets or sets the customer's last name
            /// </summary>
            [XmlElement]
            public String LastName
            {
                get { return _lastName; }
                set { _lastName = value; }
            }

            /// <summary>
            /// Gets or sets the title of the method
            /// </summary>
            [XmlElement]
            public String Title
            {
                get { return _title; }
                set { _title = value; }
            }

            #endregion
        }

        /// <summary>
        /// Gets a serializer for notifications
        /// </summary>
        private static XmlSerializer UpdatedShippingAddressNotificationSerializer
        {
            // Built once on first use and reused for every later shipping address alert.
            get
            {
                if (_updatedShippingAddressNotificationSerializer == null)
                    _updatedShippingAddressNotificationSerializer = new XmlSerializer(typeof(UpdatedShippingAddressNotification));
                return _updatedShippingAddressNotificationSerializer;
            }
        }
        static XmlSerializer _updatedShippingAddressNotificationSerializer;

        /// <summary>
        /// Format the notification into displayable alert text
        /// </summary>
        /// <param name="notificationXml">The notificaiton to build into a string</param>
        private String BuildUpdatedShippingAddressNotification(String notificationXml)
        {
            try
            {
                var reader = new StringReader(notificationXml);
                var notification = (UpdatedShippingAddressNotification)UpdatedShippingAddressNotificationSerializer.Deserialize(reader);
                if (notification == null)
                    return notificationXml;

                StringBuilder message = new StringBuilder();
                // A missing Title element leaves null, which AppendFormat shows as empty quotes.
                message.AppendFormat("Customer has updated shipping address '{0}'.", notification.Title);
                return message.ToString();
            }
            catch (Exception ex)
            {
                StringBuilder message = new StringBuilder();
                message.AppendFormat("Unable to read notification: {0}", ex.Message);
                message.AppendLine();
                message.Append(notificationXml);
                return message.ToString();
            }
        }

        #endregion

        #endregion
    }
}
