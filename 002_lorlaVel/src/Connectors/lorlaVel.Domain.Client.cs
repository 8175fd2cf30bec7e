/*
 * Declares shared contracts for the connectors and entities: a logger interface with its
 * event-type and message-format enums, and enums for payments, services, products, customer
 * summaries and report parameters. None of these declarations has behaviour of its own, so
 * implementers of ILogger and the code that reads these enums give them meaning. Several enums
 * start numbering at 1, so a default-initialised field of those types holds 0, which matches no
 * named member. The Flags enums use distinct bits so that values can be combined.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO.Compression;
using System.Net.Http;
using System.Net.Http.Formatting;
using System.Threading;
using System.Threading.Tasks;

namespace lorlaVel.Connectors
{
    /// <summary>
    /// Each message overload takes a composite format string plus params values, and the Ex
    /// variants also take an exception. SubmitLogsAsync needs the API URL and access key, and its
    /// cancellation token is nullable with a null default, so callers may omit it.
    /// </summary>
    public interface ILogger
    {
        void LogInfo(string message, params object[] values);
        void LogInfoEx(Exception ex, string message, params object[] values);
        void LogWarning(string message, params object[] values);
        void LogWarningEx(Exception ex, string message, params object[] values);
        void LogError(string message, params object[] values);
        void LogErrorEx(Exception ex, string message, params object[] values);
        void LogPerformance(TimeSpan duration, string message, params object[] values);
        void LogEntity(string entityTypeName, object entity, string message, params object[] values);
        void LogTrace(string message, params object[] values);
        void LogReport(ReportLogEvent report, string reportSummary, params object[] values);
        void Log(LogEvent logEvent);
        void LogMultiple(IEnumerable<LogEvent> logEvents);
        Task SubmitLogsAsync(string loggingApiUrl, string accessKey, CancellationToken? token = null);
        string ContextExternalId { get; set; }
        bool TracingEnabled { get; set; }
        int Count { get; }
    }

    /// <summary>
    /// The values fall into ranges: 0 to 7 for severity and category, 10 to 13 for lifecycle, 20
    /// for trace and 30 for performance. Stored numbers depend on these explicit values and not on
    /// declaration order.
    /// </summary>
    public enum LogEventType
    {
        Undefined = 0,
        Critical = 1,
        Error = 2,
        Warning = 3,
        Event = 4,
        Info = 5,
        CodeBug = 6,
        Security = 7,

        Start = 10,
        Stop = 11,
        Suspend = 12,
        Resume = 13,

        Trace = 20,
        Performance = 30
    }

    public enum LogMessageFormat
    {
        Text = 0,
        HTML = 1,
        XML = 2,
        Json = 3,
        Binary = 4
    }
}

namespace lorlaVel.Entities
{
    public enum AlertCategory
    {
        Undefined,
        Informational, //provide info to the users
        Confirmation,  //require confirmation by the users
        Problem
    }

    /// <summary>
    /// Each brand has its own bit, so Visa|MasterCard stores 5 and Undefined (0) means no brand is
    /// set.
    /// </summary>
    [Flags]
    public enum CreditCardType
    {
        Undefined = 0,
        Visa = 1,
        Discover = 2,
        MasterCard = 4,
        AmericanExpress = 8,
    }

    public enum EngagementListType
    {
        CustomerList = 0,
        SubscriberGroup = 1,
        Club = 2,
        LoyaltyProgram = 3,
    }

    /// <summary>
    /// Adds Id and Code to whatever IEntity and ISystemExternalIds already require.
    /// </summary>
    public interface IEntityReference : IEntity, lorlaVel.ISystemExternalIds
    {
        int Id { get; set; }
        string Code { get; set; }
    }

    /// <summary>
    /// Each payment kind is its own bit, so CreditCard|PayPal stores 9, and LoyaltyCard takes bit
    /// 32.
    /// </summary>
    [Flags]
    public enum PaymentType
    {
        Undefined = 0,
        CreditCard = 1,
        GiftCard = 2,
        ElectronicFunds = 4,
        PayPal = 8,
        ACH = 16,
        LoyaltyCard = 32
    }

    /// <summary>
    /// No explicit values are given, so the members are numbered 0 to 4 in declaration order, and
    /// reordering them changes any stored numbers.
    /// </summary>
    public enum ReservedLineOptionLabels
    {
        DirectorModuleId,
        CopyFromLoginDomain,
        ProvisionKey,
        ClubMemberPreferences,
        RepeatDelivery
    }

    /// <summary>
    /// Numbering starts at 1, so default(ScalarOperator) is 0 and names no operator.
    /// </summary>
    public enum ScalarOperator
    {
        EQ = 1,
        LT = 2,
        GT = 3,
        LE = 4,
        GE = 5,
    }

    /// <summary>
    /// Domain through WebSnippets take 1 to 10 implicitly, then the values jump to 20, 100, 200,
    /// 201 and 300. Inserting a member before WebSnippets would shift the numbers of every implicit
    /// member after it.
    /// </summary>
    public enum ServiceType
    {
        Undefined = 0,
        Domain,
        Director,
        LoyaltyEngine,
        EngagementEngine,
        Grid,
        POSSnippets,
        MyMobileLoyalty,
        OrderEngine,
        ServiceControlManager,
        WebSnippets,
        ServiceProviderGateway = 20,

        Custom = 100,

        ServiceProvider = 200,
        Plugin = 201,
        Application = 300
    }

    public enum ServiceTypeRole
    {
        Undefined,
        WorkerRole,
        WebRole,
        ConsoleApp,
        ServiceMonitor,
        TestApp
    }

    public enum TextMatchOperator
    {
        Matches = 1,
        Contains = 2,
        StartsWith = 3,
        EndsWith = 4,
    }

    public enum UserType
    {
        Standard = 1,
        Pro = 2,
        Enterprise = 3
    }

    public enum WeightUnit
    {
        Undefined = 0,
        Pounds,
        Kilograms
    }
}

namespace lorlaVel.Entities.Customers
{
    public interface IPartySummary
    {
        string Title { get; set; }
        string FirstName { get; set; }
        string LastName { get; set; }
        string CompanyName { get; set; }
        Address Address { get; set; }
        string Phone { get; set; }
        string EmailAddress { get; set; }
    }
}

namespace lorlaVel.Entities.Products
{
    public enum ProductType
    {
        Undefined = 0,
        Standard = 1,
        NonInventory = 2,
        Assembly = 3,
        Kit = 4,
        GiftCard = 5,
        GiftCertificate = 6,
        Coupon = 7,
        ShippingCharge = 8,
        CustomerIdentifier = 9
    }
}

namespace lorlaVel.Reporting
{
    public enum ColumnType
    {
        Unknown = 0,
        Int,
        String,
        Decimal,
        Money,
        Date,
        Time,
        DateTime,
        Bool,
        Byte,
        Id,
        LocalDate,
        LocalTime,
        LocalDateTime
    }

    /// <summary>
    /// All is 255, which sets the low eight bits, so All includes Parameters and
    /// HasFlag(Parameters) is true for it.
    /// </summary>
    [Flags]
    public enum CustomizationOptions
    {
        None = 0,
        Parameters = 1,
        All = 255
    }

    public enum DateRangeType
    {
        Custom = 0,
        All,
        Today,
        Yesterday,
        CurrentWeek,
        LastWeek,
        CurrentMonth,
        LastMonth,
        CurrentQuarter,
        LastQuarter,
        CurrentYear,
        LastYear
    }

    /// <summary>
    /// None is 1, Null through False follow as 2 to 12, and Custom is fixed at 20, so 0 names
    /// nothing.
    /// </summary>
    public enum ParameterDefault
    {
        None = 1,
        Null,
        Default,
        Min,
        Max,
        All,
        StartOfMonth,
        EndOfMonth,
        StartOfYear,
        EndOfYear,
        True,
        False,
        Custom = 20
    }

    /// <summary>
    /// Int is 1 and the rest follow up to LocalDateTimeRange at 13, so 0 is not a parameter type.
    /// </summary>
    public enum ParameterType
    {
        Int = 1,
        String,
        Bool,
        Decimal,
        Money,
        Date,
        Time,
        DateTime,
        IdList,
        IdListSingle,
        DateTimeRange,
        LocalDateTime,
        LocalDateTimeRange
    }

    /// <summary>
    /// Numbering starts at 1, so a zero value means no delivery method was chosen.
    /// </summary>
    public enum ReportDelivery
    {
        Url = 1,
        Email,
        GridFileExport,
        ExportProvider
    }

    public enum ReportFormat
    {
        Html = 1,
        Excel,
        CSV,
        Tab,
        PDF,
        OData,
        Custom
    }
}
