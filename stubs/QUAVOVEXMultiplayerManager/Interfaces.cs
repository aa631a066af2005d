// Stand-in for the maker's QUAVOVEXMultiplayerManager library, which no part holds and no registry
// serves. Only the members the parts call. Check-outs and flags of one specification file are kept
// for real in two binary files beside it ("<file>.checkouts" and "<file>.flags"), so that two users
// (or two managers) of one file see each other's check-outs and flags.
using System;
using System.Collections.Generic;
using System.Linq;

namespace QUAVOVEXMultiplayerManager
{
    public enum BinaryFlagType
    {
        SystemOutline = 0,
        ActiveUser = 1,
        Spaces = 2,
        Documents = 3,
        LastTransaction = 4,
        JobDetails = 5,
        ValidatePoll = 6,
        ContractCheckout = 7,
        UniversalKeywordFlag = 8,
        ProjectDetailsOutline = 9,
        DocumentCheckout = 10,
        OutlineSpec = 11,
        ProjectDetailsGeneral = 12,
        ProjectDetailsContract = 13,
        ProjectDetailsDrawingsDocuments = 14,
        ProjectDetailsLocations = 15
    }

    /// <summary>What a check-out record stands for.</summary>
    public enum CheckoutAction
    {
        None = 0,
        ViewSpecification = 1,
        Checkout = 2,
        Create = 3,
        Exclusive = 4
    }

    /// <summary>Who holds a record, and on which machine.</summary>
    public interface IBinaryFileItem
    {
        string User { get; }
        string MachineName { get; }
        DateTime TimeStamp { get; }
    }

    public interface ICheckoutItem
    {
        Guid ID { get; }
        Guid ObjectID { get; }
        Guid EntityId { get; }
        Guid ParentID { get; }
        string Notation { get; }
        string Title { get; }
        string User { get; }
        string MachineName { get; }
        DateTime? LastModified { get; }
        int LockCount { get; }
        CheckoutAction ActionType { get; }
        string TypeIdentifier { get; }
    }

    /// <summary>A check-out as the locked-items list shows it.</summary>
    public interface ICheckedOutItem : ICheckoutItem
    {
        Guid ItemID { get; }
        int ItemType { get; }
        DateTime TimeStamp { get; }
    }

    public interface IFlagItem
    {
        BinaryFlagType FlagType { get; }
        string User { get; }
        string MachineName { get; }
        DateTime TimeStamp { get; }
        string Text { get; }
    }

    public delegate void FileOutOfDateEventHandler(DateTime modificationDateTime, string flagText);
    public delegate void FileCheckOutChangedEventHandler();

    public interface IMultiplayerManager
    {
        string CurrentUser { get; }
        bool IsClosed { get; }

        event FileOutOfDateEventHandler FileOutOfDate;
        event FileCheckOutChangedEventHandler FileCheckOutChangedHandler;

        void InitializeLoggedInNum();
        void Close();

        ICheckoutItem CreateCheckoutItem(Guid id, string notation);
        IEnumerable<ICheckoutItem> DoCheckout(IEnumerable<ICheckoutItem> items);
        IEnumerable<ICheckoutItem> DoCheckin(IEnumerable<ICheckoutItem> items, bool force = false);
        void DoExclusiveCheckout(IEnumerable<ICheckoutItem> items);
        void DoExclusiveCheckin();
        ICheckoutItem GetCheckoutInformation(ICheckoutItem item);
        ICheckoutItem GetItem(Guid id);
        IEnumerable<ICheckoutItem> GetItems();
        IEnumerable<ICheckoutItem> GetItemsByNotation(string notation, CheckoutAction action);
        IEnumerable<ICheckoutItem> GetAllCheckoutItemsForCurrentUser();
        IEnumerable<ICheckoutItem> GetAllCheckoutsForOtherUsers(IEnumerable<Guid> ids);
        IEnumerable<ICheckedOutItem> GetCheckedOutItems();

        IQueryable<ICheckoutItem> AddClause(Guid entityId, Guid parentEntity, string notation, string suffix, bool checkout);
        void RemoveClause(Guid entityId, Guid parentEntity, string notation);
        List<Tuple<Guid, Guid>> ConfirmActionItems(List<Guid> entityIds);
        void CleanUpActionItems(List<Guid> entityIds);
        string GetLastTypeIndentifier(ICheckoutItem item);

        bool CreateFlag(BinaryFlagType flagType, bool overwrite);
        IFlagItem GetFlag(BinaryFlagType flagType);
        void RemoveFlag(BinaryFlagType flagType);
        IEnumerable<IFlagItem> GetFlagItems();
    }

    public static class MultiplayerFactory
    {
        /// <summary>
        /// A manager that keeps the check-outs of specificationFile in binary files beside it, for the
        /// user that currentUser names at each call (the machine's user when it names none).
        /// </summary>
        public static IMultiplayerManager CreateBinaryManager(string specificationFile, Func<string> currentUser = null)
        {
            return new BinaryMultiplayerManager(specificationFile, currentUser);
        }
    }
}
