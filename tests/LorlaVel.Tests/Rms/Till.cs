using System;
using System.Diagnostics;
using System.Linq;
using System.Net.Http;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Mapper;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;

namespace LorlaVel.Tests.Rms
{
    /// <summary>
    /// The register as the hooks see it: the process's loyalty client registered with the loyalty
    /// stand-in and a new sale on the RMS stand-in, a way to press a handler's ProgId the way RMS
    /// does, and what a POS snippet page would do to the service's cart.
    /// </summary>
    static class Till
    {
        public const string Collection = "RmsHooks";

        /// <summary>
        /// The process's client, locked to the stand-in's device in the settings folder the
        /// database fixture chose, registered, and with a new cart.
        /// </summary>
        public static ILoyaltyClient Client(LoyaltyServiceFixture service)
        {
            ConnectorSettings.Initialize("RMS hook tests");
            var settings = ConnectorSettings.Current;
            settings.LoginDomain = LoyaltyServiceFixture.LoginDomain;
            settings.DeviceKey = LoyaltyServiceFixture.DeviceKey;
            settings.AccessKey = new EncryptDecrypt().EncryptData(LoyaltyServiceFixture.AccessKey);
            settings.OverrideDomainUrl = service.BaseUrl;
            settings.Save();
            var client = CompositeRoot.Client;
            client.UpdateSettings(settings);
            AsyncHelper.RunSync(() => client.RegisterAsync());
            client.ClearCustomer();
            POSTransInfo.InitializeCurrent();
            return client;
        }

        /// <summary>Leaves no sale behind: the client's customer and cart, and the sale's details.</summary>
        public static void Reset(ILoyaltyClient client)
        {
            client.ClearCustomer();
            POSTransInfo.InitializeCurrent();
        }

        public static RmsPos.Store Store()
        {
            var store = new RmsPos.Store();
            store.Items.Add(new RmsPos.Item { Id = 1, ItemLookupCode = "TEA", Description = "Green tea", Price = 10m });
            store.Items.Add(new RmsPos.Item { Id = 2, ItemLookupCode = "MUG", Description = "Coffee mug", Price = 12m });
            store.Items.Add(new RmsPos.Item { Id = 3, ItemLookupCode = "BOOK", Description = "Brewing guide", Price = 60m });
            store.ReasonCodes.Add(new RmsPos.ReasonCode { ID = 7, Code = "TEA10", Description = "Tea discount" });
            // The customers of the RMS database, which the hooks write to and set by ID.
            foreach (var customer in DBEntityMapper.GetMapper<RMSCustomer>().GetAll<RMSCustomer>())
                store.Customers.Add(new RmsPos.Customer { ID = customer.LocalId, AccountNumber = customer.AccountNumber });
            return store;
        }

        public static RmsPos.Entry Ring(RmsPos.Session session, string lookupCode, decimal quantity) =>
            session.Transaction.Entries.Add(0, lookupCode, quantity, 0m, true, 0m, "", "", false);

        /// <summary>Creates the object of the ProgId as RMS does and calls Process(session).</summary>
        public static bool Press(string hook, RmsPos.Session session)
        {
            var handler = Microsoft.VisualBasic.Interaction.CreateObject("LorlaVel.RMSComHooks." + hook);
            try
            {
                return (bool)handler.GetType().InvokeMember("Process", BindingFlags.InvokeMethod, null, handler, new object[] { session });
            }
            catch (TargetInvocationException ex)
            {
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
                throw;
            }
        }

        /// <summary>What the snippet page does on the service's cart (attach a customer, add a coupon, ...).</summary>
        public static void Page(LoyaltyServiceFixture service, Guid cartUid, string what, string json)
        {
            using (var http = new HttpClient())
            {
                var response = http.PostAsync(service.BaseUrl + "snippets/api/Carts/" + cartUid + "/" + what, new StringContent(json, Encoding.UTF8, "application/json")).Result;
                response.EnsureSuccessStatusCode();
            }
        }

        /// <summary>A customer the cashier found on the page, on the client and the service's cart.</summary>
        public static Customer Attach(LoyaltyServiceFixture service, ILoyaltyClient client, string code)
        {
            Page(service, client.CurrentCartUid, "Customer", "{\"Code\":\"" + code + "\"}");
            var customer = AsyncHelper.RunSync(() => client.LoyaltyService.CartResource.GetCustomerAsync(client.CurrentCartUid));
            client.SetCurrentCustomer(customer);
            return customer;
        }

        public static void Answer(Form messageBox, string button) =>
            messageBox.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick();

        /// <summary>The message of a message box (Mono draws it, so it is read from the box's field).</summary>
        public static string Text(Form messageBox) =>
            (string)messageBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(messageBox) ?? messageBox.Text;

        public static void Click(Form form, string button) => FormDriver.Find<Button>(form, button).PerformClick();

        /// <summary>Clicks once the driver's step is over, for a click that opens another dialog.</summary>
        public static void ClickLater(Form form, string button) => form.BeginInvoke(new Action(() => Click(form, button)));

        public static void Type(Form form, string box, string text) => FormDriver.Find<TextBox>(form, box).Text = text;
    }

    /// <summary>The hook tests need the loyalty stand-in and the RMS database stand-in.</summary>
    [Xunit.CollectionDefinition(Till.Collection)]
    public class RmsHooksCollection : Xunit.ICollectionFixture<DatabaseFixture>, Xunit.ICollectionFixture<LoyaltyServiceFixture>
    {
    }
}
