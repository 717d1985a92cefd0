/*
 * Wraps one native Pocket Outlook contact item, whose interface pointer is kept in the PimItem
 * base, and exposes its fields as .NET properties with matching change events. Each getter reads
 * its field through the base PropertyGet, using a property id and a VARIANT type. Each setter
 * writes through a typed method on IContact, turns a failing HRESULT into an exception, and only
 * then raises its event. The constructors create a new item, adopt an existing pointer, or look an
 * item up by ItemId and probe it with QueryInterface. Update, Delete and ShowDialog send numeric
 * ids through the base Invoke.
 */
namespace InTheHand.WindowsMobile.PocketOutlook
{
    using System;
    using System.Runtime.InteropServices;
    using InTheHand;
    using InTheHand.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

    public sealed partial class Contact : PimItem, IDisposable
    {
        /// <summary>
        /// Backing delegates for the change events below. Each one is null until a handler is
        /// added, and each setter checks for null before invoking, so a field change with no
        /// subscribers costs only that check.
        /// </summary>
        private EventHandler fileAsChanged;
        /// <summary>
        /// Raised by the Title setter, which writes the full-name field; the job title has its own
        /// delegate, jobTitleChanged.
        /// </summary>
        private EventHandler titleChanged;
        private EventHandler firstNameChanged;
        private EventHandler middleNameChanged;
        private EventHandler lastNameChanged;
        private EventHandler suffixChanged;
        /// <summary>
        /// Raised by CompanyName, whose setter writes through set_Company.
        /// </summary>
        private EventHandler companyNameChanged;
        private EventHandler businessTelephoneNumberChanged;
        private EventHandler businessFaxNumberChanged;
        private EventHandler businessAddressStreetChanged;
        private EventHandler businessAddressCityChanged;
        private EventHandler businessAddressStateChanged;
        private EventHandler businessAddressPostalCodeChanged;
        private EventHandler businessAddressCountryChanged;
        private EventHandler email1AddressChanged;
        private EventHandler mobileTelephoneNumberChanged;
        /// <summary>
        /// Raised by WebPage, whose getter reads PROPID_UTILITY1 and whose setter calls
        /// set_WebPage.
        /// </summary>
        private EventHandler webPageChanged;
        private EventHandler homeTelephoneNumberChanged;
        private EventHandler homeAddressStreetChanged;
        private EventHandler homeAddressCityChanged;
        private EventHandler homeAddressStateChanged;
        private EventHandler homeAddressPostalCodeChanged;
        private EventHandler homeAddressCountryChanged;
        /// <summary>
        /// Raised by Categories, whose setter calls set_Categories.
        /// </summary>
        private EventHandler categoriesChanged;
        /// <summary>
        /// Raised by JobTitle, whose setter writes through set_Title.
        /// </summary>
        private EventHandler jobTitleChanged;
        private EventHandler departmentChanged;
        private EventHandler officeLocationChanged;
        private EventHandler otherAddressStreetChanged;
        private EventHandler otherAddressCityChanged;
        private EventHandler otherAddressStateChanged;
        private EventHandler otherAddressPostalCodeChanged;
        private EventHandler otherAddressCountryChanged;
        private EventHandler pagerNumberChanged;
        private EventHandler carTelephoneNumberChanged;
        private EventHandler homeFaxNumberChanged;
        private EventHandler business2TelephoneNumberChanged;
        private EventHandler home2TelephoneNumberChanged;
        private EventHandler radioTelephoneNumberChanged;
        private EventHandler email2AddressChanged;
        private EventHandler email3AddressChanged;
        private EventHandler assistantNameChanged;
        private EventHandler assistantTelephoneNumberChanged;
        private EventHandler birthdayChanged;
        private EventHandler anniversaryChanged;
        private EventHandler spouseChanged;
        private EventHandler childrenChanged;
        /// <summary>
        /// Raised by the Body setter only; the BodyInk setter below raises no event.
        /// </summary>
        private EventHandler bodyChanged;
        private EventHandler yomiFirstNameChanged;
        private EventHandler yomiLastNameChanged;
        private EventHandler yomiCompanyNameChanged;

        /// <summary>
        /// The custom accessors keep handlers in anniversaryChanged. The Anniversary setter raises
        /// the event after set_Anniversary succeeds, even when the new date equals the old one,
        /// because the setter never compares values.
        /// </summary>
        public event EventHandler AnniversaryChanged
        {
            // Synchronized makes the accessor lock this instance, so a subscribe and an
            // unsubscribe running at the same time cannot interleave their read-modify-write of
            // the delegate field.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Combining creates a new multicast delegate. Adding the same handler twice makes
                // it run twice for each change.
                this.anniversaryChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // Removal drops the last matching occurrence. Removing a handler that was never
                // added leaves the list unchanged, and removing the only handler sets the field
                // back to null, which the setter's null check then skips.
                this.anniversaryChanged -= value;
            }
        }

        /// <summary>
        /// Stored in assistantNameChanged and raised by the AssistantName setter after
        /// set_AssistantName reports success.
        /// </summary>
        public event EventHandler AssistantNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.assistantNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.assistantNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by AssistantTelephoneNumber once set_AssistantTelephoneNumber succeeds. A failing
        /// HRESULT throws before this event can fire.
        /// </summary>
        public event EventHandler AssistantTelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.assistantTelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.assistantTelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Birthday after set_Birthday succeeds. The event carries EventArgs.Empty, so
        /// handlers must read Birthday again to see the new date.
        /// </summary>
        public event EventHandler BirthdayChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.birthdayChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.birthdayChanged -= value;
            }
        }

        /// <summary>
        /// Raised by the Body setter after set_Body succeeds. Writing BodyInk does not raise it.
        /// </summary>
        public event EventHandler BodyChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.bodyChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.bodyChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessAddressCity once set_BusinessAddressCity returns a success HRESULT.
        /// </summary>
        public event EventHandler BusinessAddressCityChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessAddressCityChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessAddressCityChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessAddressCountry after set_BusinessAddressCountry succeeds.
        /// </summary>
        public event EventHandler BusinessAddressCountryChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessAddressCountryChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessAddressCountryChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessAddressPostalCode after set_BusinessAddressPostalCode succeeds.
        /// </summary>
        public event EventHandler BusinessAddressPostalCodeChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessAddressPostalCodeChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessAddressPostalCodeChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessAddressState after set_BusinessAddressState succeeds.
        /// </summary>
        public event EventHandler BusinessAddressStateChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessAddressStateChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessAddressStateChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessAddressStreet after set_BusinessAddressStreet succeeds. Each of the
        /// business address parts has its own event, so setting all five raises five separate
        /// events.
        /// </summary>
        public event EventHandler BusinessAddressStreetChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessAddressStreetChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessAddressStreetChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessFaxNumber after set_BusinessFaxNumber succeeds.
        /// </summary>
        public event EventHandler BusinessFaxNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessFaxNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessFaxNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by BusinessTelephoneNumber after set_BusinessTelephoneNumber succeeds.
        /// Business2TelephoneNumber has its own event.
        /// </summary>
        public event EventHandler BusinessTelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.businessTelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.businessTelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Business2TelephoneNumber after set_Business2TelephoneNumber succeeds.
        /// </summary>
        public event EventHandler Business2TelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.business2TelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.business2TelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by CarTelephoneNumber after set_CarTelephoneNumber succeeds.
        /// </summary>
        public event EventHandler CarTelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.carTelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.carTelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Categories after set_Categories succeeds. The property is one string, so
        /// changing any one label raises a single event for the whole list.
        /// </summary>
        public event EventHandler CategoriesChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.categoriesChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.categoriesChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Children after set_Children succeeds.
        /// </summary>
        public event EventHandler ChildrenChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.childrenChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.childrenChanged -= value;
            }
        }

        /// <summary>
        /// Raised by CompanyName after set_Company succeeds. YomiCompanyName has a separate event.
        /// </summary>
        public event EventHandler CompanyNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.companyNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.companyNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Department after set_Department succeeds.
        /// </summary>
        public event EventHandler DepartmentChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.departmentChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.departmentChanged -= value;
            }
        }

        /// <summary>
        /// Chains to the pointer constructor with IntPtr.Zero, so the base starts empty. Then it
        /// asks the shared OutlookSession.app to create an item, and that item's pointer is written
        /// into the base field. It depends on OutlookSession.app being set up before it is called.
        /// </summary>
        public Contact() : this(System.IntPtr.Zero)
        {
            // CreateItem writes the new item's pointer straight into this.pointer through ref,
            // replacing the IntPtr.Zero left by the chained constructor.
            OutlookSession.app.CreateItem(2, ref this.pointer);
        }

        /// <summary>
        /// Adopts an existing native pointer as it is. Copy uses it with a real pointer, and the
        /// other two constructors use it with IntPtr.Zero, so every construction goes through the
        /// PimItem base.
        /// </summary>
        internal Contact(System.IntPtr pIContact) : base(pIContact)
        {
        }

        /// <summary>
        /// Resolves an ItemId to a native item through the session, then checks the item by asking
        /// it for a second interface. If that probe throws, the caller gets an ArgumentException
        /// instead of the underlying error.
        /// </summary>
        public Contact(ItemId itemId) : this(System.IntPtr.Zero)
        {
            // Receives the probe's interface pointer. It stays IntPtr.Zero unless QueryInterface
            // hands one back, which tells the finally block whether there is a reference to
            // release.
            System.IntPtr ppStorage = System.IntPtr.Zero;
       
            // poomId is the session-level id held by ItemId. The fetched pointer is stored in
            // this.pointer before the probe, so QueryInterface runs against the item just fetched.
            OutlookSession.app.GetItemFromOid(itemId.poomId, ref this.pointer);
            try
            {
                // The interface id is fixed. Only whether the item answers for it matters here;
                // the resulting pointer is never used for anything else.
                Guid iid = new Guid("7F804E40-2010-11d2-8F18-0000F87A4335");
                // Only an exception from this call reaches the catch below, where it is turned
                // into the ArgumentException.
                this.QueryInterface(iid, ref ppStorage);
            }
            catch
            {
                // Any exception from the probe, whatever its cause, is replaced by this
                // ArgumentException, so the original error detail does not reach the caller.
                throw new ArgumentException("Item referred to by ItemId is not a Contact");
            }
            finally
            {
                // The probe reference only proves that the item supports the interface. It is
                // released whether the check passed or failed, so the Contact keeps only the
                // pointer it got from GetItemFromOid.
                if (ppStorage != System.IntPtr.Zero)
                {
                    // Drops the reference that QueryInterface added to ppStorage.
                    ComMarshal.Release(ppStorage);
                }
            }
        }

        /// <summary>
        /// Asks the native item for a duplicate by reading property 436 as VT_UNKNOWN, then wraps
        /// the returned interface pointer in a new Contact through the internal constructor. A zero
        /// pointer gives null rather than a wrapper around nothing, so callers must check the
        /// result.
        /// </summary>
        public Contact Copy()
        {
            // PropertyGet returns a boxed object. The explicit cast needs that object to be a
            // boxed IntPtr, or it throws InvalidCastException.
            System.IntPtr pointer = (IntPtr) this.PropertyGet(436, VarEnum.VT_UNKNOWN);
            if (pointer != System.IntPtr.Zero)
            {
                // The new wrapper holds the duplicate's pointer, while this Contact keeps its own
                // pointer.
                return new Contact(pointer);
            }
            return null;
        }

        /// <summary>
        /// Raised by Email1Address after set_Email1Address succeeds. The second and third addresses
        /// have their own events.
        /// </summary>
        public event EventHandler Email1AddressChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.email1AddressChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.email1AddressChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Email2Address after set_Email2Address succeeds.
        /// </summary>
        public event EventHandler Email2AddressChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.email2AddressChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.email2AddressChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Email3Address after set_Email3Address succeeds.
        /// </summary>
        public event EventHandler Email3AddressChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.email3AddressChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.email3AddressChanged -= value;
            }
        }

        /// <summary>
        /// Raised by FileAs after set_FileAs succeeds. ToString returns FileAs, so a handler that
        /// refreshes a displayed list can rely on this event.
        /// </summary>
        public event EventHandler FileAsChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.fileAsChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.fileAsChanged -= value;
            }
        }

        /// <summary>
        /// Raised by FirstName after set_FirstName succeeds. YomiFirstName has a separate event.
        /// </summary>
        public event EventHandler FirstNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.firstNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.firstNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeAddressCity after set_HomeAddressCity succeeds.
        /// </summary>
        public event EventHandler HomeAddressCityChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeAddressCityChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeAddressCityChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeAddressCountry after set_HomeAddressCountry succeeds.
        /// </summary>
        public event EventHandler HomeAddressCountryChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeAddressCountryChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeAddressCountryChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeAddressPostalCode after set_HomeAddressPostalCode succeeds.
        /// </summary>
        public event EventHandler HomeAddressPostalCodeChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeAddressPostalCodeChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeAddressPostalCodeChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeAddressState after set_HomeAddressState succeeds.
        /// </summary>
        public event EventHandler HomeAddressStateChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeAddressStateChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeAddressStateChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeAddressStreet after set_HomeAddressStreet succeeds.
        /// </summary>
        public event EventHandler HomeAddressStreetChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeAddressStreetChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeAddressStreetChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeFaxNumber after set_HomeFaxNumber succeeds.
        /// </summary>
        public event EventHandler HomeFaxNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeFaxNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeFaxNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by HomeTelephoneNumber after set_HomeTelephoneNumber succeeds.
        /// Home2TelephoneNumber has its own event.
        /// </summary>
        public event EventHandler HomeTelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.homeTelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.homeTelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Home2TelephoneNumber after set_Home2TelephoneNumber succeeds.
        /// </summary>
        public event EventHandler Home2TelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.home2TelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.home2TelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by JobTitle, whose setter writes through set_Title. The Title property raises
        /// TitleChanged instead.
        /// </summary>
        public event EventHandler JobTitleChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.jobTitleChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.jobTitleChanged -= value;
            }
        }

        /// <summary>
        /// Raised by LastName after set_LastName succeeds. YomiLastName has a separate event.
        /// </summary>
        public event EventHandler LastNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.lastNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.lastNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by MiddleName after set_MiddleName succeeds.
        /// </summary>
        public event EventHandler MiddleNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.middleNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.middleNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by MobileTelephoneNumber after set_MobileTelephoneNumber succeeds.
        /// </summary>
        public event EventHandler MobileTelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.mobileTelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.mobileTelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by OfficeLocation after set_OfficeLocation succeeds.
        /// </summary>
        public event EventHandler OfficeLocationChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.officeLocationChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.officeLocationChanged -= value;
            }
        }

        /// <summary>
        /// Raised by OtherAddressCity after set_OtherAddressCity succeeds.
        /// </summary>
        public event EventHandler OtherAddressCityChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.otherAddressCityChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.otherAddressCityChanged -= value;
            }
        }

        /// <summary>
        /// Raised by OtherAddressCountry after set_OtherAddressCountry succeeds.
        /// </summary>
        public event EventHandler OtherAddressCountryChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.otherAddressCountryChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.otherAddressCountryChanged -= value;
            }
        }

        /// <summary>
        /// Raised by OtherAddressPostalCode after set_OtherAddressPostalCode succeeds.
        /// </summary>
        public event EventHandler OtherAddressPostalCodeChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.otherAddressPostalCodeChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.otherAddressPostalCodeChanged -= value;
            }
        }

        /// <summary>
        /// Raised by OtherAddressState after set_OtherAddressState succeeds.
        /// </summary>
        public event EventHandler OtherAddressStateChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.otherAddressStateChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.otherAddressStateChanged -= value;
            }
        }

        /// <summary>
        /// Raised by OtherAddressStreet after set_OtherAddressStreet succeeds.
        /// </summary>
        public event EventHandler OtherAddressStreetChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.otherAddressStreetChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.otherAddressStreetChanged -= value;
            }
        }

        /// <summary>
        /// Raised by PagerNumber after set_PagerNumber succeeds.
        /// </summary>
        public event EventHandler PagerNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.pagerNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.pagerNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by RadioTelephoneNumber after set_RadioTelephoneNumber succeeds.
        /// </summary>
        public event EventHandler RadioTelephoneNumberChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.radioTelephoneNumberChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.radioTelephoneNumberChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Spouse after set_Spouse succeeds.
        /// </summary>
        public event EventHandler SpouseChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.spouseChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.spouseChanged -= value;
            }
        }

        /// <summary>
        /// Raised by Suffix after set_Suffix succeeds.
        /// </summary>
        public event EventHandler SuffixChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.suffixChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.suffixChanged -= value;
            }
        }

        /// <summary>
        /// Raised by the Title setter, which calls set_FullName. Setting JobTitle does not raise
        /// this event.
        /// </summary>
        public event EventHandler TitleChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.titleChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.titleChanged -= value;
            }
        }

        /// <summary>
        /// Raised by WebPage after set_WebPage succeeds.
        /// </summary>
        public event EventHandler WebPageChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.webPageChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.webPageChanged -= value;
            }
        }

        /// <summary>
        /// Raised by YomiCompanyName after set_YomiCompanyName succeeds.
        /// </summary>
        public event EventHandler YomiCompanyNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.yomiCompanyNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.yomiCompanyNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by YomiFirstName after set_YomiFirstName succeeds.
        /// </summary>
        public event EventHandler YomiFirstNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.yomiFirstNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.yomiFirstNameChanged -= value;
            }
        }

        /// <summary>
        /// Raised by YomiLastName after set_YomiLastName succeeds.
        /// </summary>
        public event EventHandler YomiLastNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.yomiLastNameChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.yomiLastNameChanged -= value;
            }
        }

        /// <summary>
        /// The filing order of the contact for the purpose of alphabetical display.
        /// </summary>
        public string FileAs
        {
            // Reads the field by property id as a BSTR. If PropertyGet returns null, the string
            // cast yields null rather than throwing.
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_FILEAS, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through the typed IContact method rather than by property id. hr holds
                // the raw HRESULT from that call.
                int hr = this.IContact.set_FileAs(value);
                // Throws for a failing HRESULT before the event code runs, so handlers only ever
                // see values that the native item accepted.
                ComMarshal.ThrowExceptionForHR(hr);
                // Nothing compares the old and new values, so every successful set raises the
                // event, including setting FileAs to the value it already has.
                if (this.fileAsChanged != null)
                {
                    this.fileAsChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The full name of the contact.
        /// </summary>
        public string Title
        {
            get
            {
                // Reads PROPID_FULLNAME, and the setter writes set_FullName, so Title and the
                // contact's full name are the same field. The job title is read and written
                // through JobTitle.
                return (string)this.PropertyGet(PropertyId.PROPID_FULLNAME, VarEnum.VT_BSTR);
            }
            set
            {
                // Goes through set_FullName. The HRESULT check and the TitleChanged event follow
                // in the same order as in every other string setter.
                int hr = this.IContact.set_FullName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.titleChanged != null)
                {
                    this.titleChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The first name of the contact.
        /// </summary>
        public string FirstName
        {
            get
            {
                // Reads PROPID_FIRSTNAME. Like every string getter here, it makes one PropertyGet
                // call each time it is read, and nothing is cached.
                return (string)this.PropertyGet(PropertyId.PROPID_FIRSTNAME, VarEnum.VT_BSTR);
            }
            set
            {
                // A failing set_FirstName throws before firstNameChanged is checked.
                int hr = this.IContact.set_FirstName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.firstNameChanged != null)
                {
                    this.firstNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The middle name of the contact.
        /// </summary>
        public string MiddleName
        {
            get
            {
                // Reads PROPID_MIDDLENAME as a BSTR.
                return (string)this.PropertyGet(PropertyId.PROPID_MIDDLENAME, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_MiddleName, then checks hr before raising the event.
                int hr = this.IContact.set_MiddleName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.middleNameChanged != null)
                {
                    this.middleNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The last name of the contact.
        /// </summary>
        public string LastName
        {
            get
            {
                // Reads PROPID_LASTNAME as a BSTR.
                return (string)this.PropertyGet(PropertyId.PROPID_LASTNAME, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_LastName, then checks hr before raising the event.
                int hr = this.IContact.set_LastName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.lastNameChanged != null)
                {
                    this.lastNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Any suffix associated with the name of the contact.
        /// </summary>
        public string Suffix
        {
            get
            {
                // Reads PROPID_SUFFIX as a BSTR.
                return (string)this.PropertyGet(PropertyId.PROPID_SUFFIX, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Suffix, then checks hr before raising the event.
                int hr = this.IContact.set_Suffix(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.suffixChanged != null)
                {
                    this.suffixChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The name of the contact's company.
        /// </summary>
        public string CompanyName
        {
            get
            {
                // Reads PROPID_COMPANY, which pairs with the set_Company call in the setter.
                return (string)this.PropertyGet(PropertyId.PROPID_COMPANY, VarEnum.VT_BSTR);
            }
            set
            {
                // The IContact method is set_Company, not set_CompanyName; the property name and
                // the native method name differ here.
                int hr = this.IContact.set_Company(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.companyNameChanged != null)
                {
                    this.companyNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The business telephone number of the contact.
        /// </summary>
        public string BusinessTelephoneNumber
        {
            get
            {
                // Reads PROPID_BUSINESSTELEPHONENUMBER as a BSTR.
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSTELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessTelephoneNumber, then checks hr before raising the
                // event.
                int hr = this.IContact.set_BusinessTelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessTelephoneNumberChanged != null)
                {
                    this.businessTelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The business fax number of the contact.
        /// </summary>
        public string BusinessFaxNumber
        {
            get
            {
                // Reads PROPID_BUSINESSFAXNUMBER as a BSTR.
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSFAXNUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessFaxNumber, then checks hr before raising the event.
                int hr = this.IContact.set_BusinessFaxNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessFaxNumberChanged != null)
                {
                    this.businessFaxNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The street address of the contact's business.
        /// </summary>
        public string BusinessAddressStreet
        {
            get
            {
                // Reads PROPID_BUSINESSADDRESSSTREET. Each part of the business address is read by
                // its own property id.
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSADDRESSSTREET, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessAddressStreet, then checks hr before raising the
                // event.
                int hr = this.IContact.set_BusinessAddressStreet(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessAddressStreetChanged != null)
                {
                    this.businessAddressStreetChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The city of the contact's business address.
        /// </summary>
        public string BusinessAddressCity
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSADDRESSCITY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessAddressCity. A failing HRESULT throws here, and the
                // city event is skipped.
                int hr = this.IContact.set_BusinessAddressCity(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessAddressCityChanged != null)
                {
                    this.businessAddressCityChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The state of the contact's business address.
        /// </summary>
        public string BusinessAddressState
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSADDRESSSTATE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessAddressState, then checks hr before raising the
                // event.
                int hr = this.IContact.set_BusinessAddressState(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessAddressStateChanged != null)
                {
                    this.businessAddressStateChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The post code of the contact's business address.
        /// </summary>
        public string BusinessAddressPostalCode
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSADDRESSPOSTALCODE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessAddressPostalCode, then checks hr before raising the
                // event.
                int hr = this.IContact.set_BusinessAddressPostalCode(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessAddressPostalCodeChanged != null)
                {
                    this.businessAddressPostalCodeChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The country of the contact's business address.
        /// </summary>
        public string BusinessAddressCountry
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESSADDRESSCOUNTRY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_BusinessAddressCountry, then checks hr before raising the
                // event.
                int hr = this.IContact.set_BusinessAddressCountry(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.businessAddressCountryChanged != null)
                {
                    this.businessAddressCountryChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The first email address of the contact.
        /// </summary>
        public string Email1Address
        {
            get
            {
                // Reads PROPID_EMAIL1ADDRESS. The second and third addresses are read by their own
                // ids, PROPID_EMAIL2ADDRESS and PROPID_EMAIL3ADDRESS.
                return (string)this.PropertyGet(PropertyId.PROPID_EMAIL1ADDRESS, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Email1Address, then checks hr before raising the event.
                int hr = this.IContact.set_Email1Address(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.email1AddressChanged != null)
                {
                    this.email1AddressChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The mobile telephone number of the contact.
        /// </summary>
        public string MobileTelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_MOBILETELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_MobileTelephoneNumber, then checks hr before raising the
                // event.
                int hr = this.IContact.set_MobileTelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.mobileTelephoneNumberChanged != null)
                {
                    this.mobileTelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The web page related to the contact.
        /// </summary>
        public string WebPage
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_UTILITY1, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_WebPage, then checks hr before raising the event.
                int hr = this.IContact.set_WebPage(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.webPageChanged != null)
                {
                    this.webPageChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The home phone number of the contact.
        /// </summary>
        public string HomeTelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMETELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeTelephoneNumber, then checks hr before raising the event.
                int hr = this.IContact.set_HomeTelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeTelephoneNumberChanged != null)
                {
                    this.homeTelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The street address for the contact's home.
        /// </summary>
        public string HomeAddressStreet
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMEADDRESSSTREET, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeAddressStreet. The home address parts follow the same
                // getter and setter pattern as the business ones.
                int hr = this.IContact.set_HomeAddressStreet(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeAddressStreetChanged != null)
                {
                    this.homeAddressStreetChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The city address for the contact's home.
        /// </summary>
        public string HomeAddressCity
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMEADDRESSCITY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeAddressCity, then checks hr before raising the event.
                int hr = this.IContact.set_HomeAddressCity(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeAddressCityChanged != null)
                {
                    this.homeAddressCityChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The state address for the contact's home.
        /// </summary>
        public string HomeAddressState
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMEADDRESSSTATE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeAddressState, then checks hr before raising the event.
                int hr = this.IContact.set_HomeAddressState(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeAddressStateChanged != null)
                {
                    this.homeAddressStateChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The post code for the contact's home.
        /// </summary>
        public string HomeAddressPostalCode
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMEADDRESSPOSTALCODE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeAddressPostalCode, then checks hr before raising the
                // event.
                int hr = this.IContact.set_HomeAddressPostalCode(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeAddressPostalCodeChanged != null)
                {
                    this.homeAddressPostalCodeChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The country for the contact's home.
        /// </summary>
        public string HomeAddressCountry
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMEADDRESSCOUNTRY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeAddressCountry, then checks hr before raising the event.
                int hr = this.IContact.set_HomeAddressCountry(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeAddressCountryChanged != null)
                {
                    this.homeAddressCountryChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// A list of category labels used to mark the current item.
        /// </summary>
        public string Categories
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_UTILITY2, VarEnum.VT_BSTR);
            }
            set
            {
                // Passes the whole category string to set_Categories in one call, so replacing the
                // list is a single native write and raises a single event.
                int hr = this.IContact.set_Categories(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.categoriesChanged != null)
                {
                    this.categoriesChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The job title of the contact.
        /// </summary>
        public string JobTitle
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_TITLE, VarEnum.VT_BSTR);
            }
            set
            {
                // JobTitle writes through set_Title and reads PROPID_TITLE, so it is separate from
                // the Title property, which uses the full-name pair.
                int hr = this.IContact.set_Title(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.jobTitleChanged != null)
                {
                    this.jobTitleChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The department that the contact works for.
        /// </summary>
        public string Department
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_DEPARTMENT, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Department, then checks hr before raising the event.
                int hr = this.IContact.set_Department(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.departmentChanged != null)
                {
                    this.departmentChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The location of the contact's office.
        /// </summary>
        public string OfficeLocation
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_OFFICELOCATION, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_OfficeLocation, then checks hr before raising the event.
                int hr = this.IContact.set_OfficeLocation(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.officeLocationChanged != null)
                {
                    this.officeLocationChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The street address of the contact's other address, if it is defined.
        /// </summary>
        public string OtherAddressStreet
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_OTHERADDRESSSTREET, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_OtherAddressStreet. The other-address parts follow the same
                // getter and setter pattern as the home and business ones.
                int hr = this.IContact.set_OtherAddressStreet(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.otherAddressStreetChanged != null)
                {
                    this.otherAddressStreetChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The city of the contact's other address, if it is defined.
        /// </summary>
        public string OtherAddressCity
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_OTHERADDRESSCITY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_OtherAddressCity, then checks hr before raising the event.
                int hr = this.IContact.set_OtherAddressCity(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.otherAddressCityChanged != null)
                {
                    this.otherAddressCityChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The state of the contact's other address, if it is defined.
        /// </summary>
        public string OtherAddressState
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_OTHERADDRESSSTATE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_OtherAddressState, then checks hr before raising the event.
                int hr = this.IContact.set_OtherAddressState(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.otherAddressStateChanged != null)
                {
                    this.otherAddressStateChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The post code of the contact's other address, if it is defined.
        /// </summary>
        public string OtherAddressPostalCode
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_OTHERADDRESSPOSTALCODE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_OtherAddressPostalCode, then checks hr before raising the
                // event.
                int hr = this.IContact.set_OtherAddressPostalCode(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.otherAddressPostalCodeChanged != null)
                {
                    this.otherAddressPostalCodeChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The country of the contact's other address, if it is defined.
        /// </summary>
        public string OtherAddressCountry
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_OTHERADDRESSCOUNTRY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_OtherAddressCountry, then checks hr before raising the event.
                int hr = this.IContact.set_OtherAddressCountry(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.otherAddressCountryChanged != null)
                {
                    this.otherAddressCountryChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The pager number of the contact.
        /// </summary>
        public string PagerNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_PAGERNUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_PagerNumber, then checks hr before raising the event.
                int hr = this.IContact.set_PagerNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.pagerNumberChanged != null)
                {
                    this.pagerNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The car telephone number of the contact.
        /// </summary>
        public string CarTelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_CARTELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_CarTelephoneNumber, then checks hr before raising the event.
                int hr = this.IContact.set_CarTelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.carTelephoneNumberChanged != null)
                {
                    this.carTelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The home fax number of the contact.
        /// </summary>
        public string HomeFaxNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOMEFAXNUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_HomeFaxNumber, then checks hr before raising the event.
                int hr = this.IContact.set_HomeFaxNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.homeFaxNumberChanged != null)
                {
                    this.homeFaxNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The second business telephone number of the contact.
        /// </summary>
        public string Business2TelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_BUSINESS2TELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Business2TelephoneNumber, then checks hr before raising the
                // event.
                int hr = this.IContact.set_Business2TelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.business2TelephoneNumberChanged != null)
                {
                    this.business2TelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The second home telephone number of the contact.
        /// </summary>
        public string Home2TelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_HOME2TELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Home2TelephoneNumber, then checks hr before raising the
                // event.
                int hr = this.IContact.set_Home2TelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.home2TelephoneNumberChanged != null)
                {
                    this.home2TelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The telephone number of the contact's radio.
        /// </summary>
        public string RadioTelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_RADIOTELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_RadioTelephoneNumber, then checks hr before raising the
                // event.
                int hr = this.IContact.set_RadioTelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.radioTelephoneNumberChanged != null)
                {
                    this.radioTelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The second email address of the contact.
        /// </summary>
        public string Email2Address
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_EMAIL2ADDRESS, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Email2Address, then checks hr before raising the event.
                int hr = this.IContact.set_Email2Address(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.email2AddressChanged != null)
                {
                    this.email2AddressChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The third email address of the contact.
        /// </summary>
        public string Email3Address
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_EMAIL3ADDRESS, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Email3Address, then checks hr before raising the event.
                int hr = this.IContact.set_Email3Address(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.email3AddressChanged != null)
                {
                    this.email3AddressChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The name of the contact's assistant.
        /// </summary>
        public string AssistantName
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_ASSISTANTNAME, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_AssistantName, then checks hr before raising the event.
                int hr = this.IContact.set_AssistantName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.assistantNameChanged != null)
                {
                    this.assistantNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The telephone number of the contact's assistant.
        /// </summary>
        public string AssistantTelephoneNumber
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_ASSISTANTTELEPHONENUMBER, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_AssistantTelephoneNumber, then checks hr before raising the
                // event.
                int hr = this.IContact.set_AssistantTelephoneNumber(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.assistantTelephoneNumberChanged != null)
                {
                    this.assistantTelephoneNumberChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The birthday of the contact.
        /// </summary>
        public DateTime Birthday
        {
            get
            {
                // Reads the field as VT_DATE and unboxes it. The cast needs PropertyGet to return
                // a boxed DateTime: another boxed type throws InvalidCastException, and null
                // throws NullReferenceException.
                return (DateTime) this.PropertyGet(PropertyId.PROPID_BIRTHDAY, VarEnum.VT_DATE);
            }
            set
            {
                // Passes the DateTime value straight to the typed setter. Nothing in this setter
                // converts or checks the range of the date.
                int hr = this.IContact.set_Birthday(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.birthdayChanged != null)
                {
                    this.birthdayChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The anniversary date of the contact.
        /// </summary>
        public DateTime Anniversary
        {
            get
            {
                // Uses the same unboxing read as Birthday, so it has the same need for a boxed
                // DateTime from PropertyGet.
                return (DateTime) this.PropertyGet(PropertyId.PROPID_ANNIVERSARY, VarEnum.VT_DATE);
            }
            set
            {
                // Writes through set_Anniversary, then checks hr before raising the event.
                int hr = this.IContact.set_Anniversary(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.anniversaryChanged != null)
                {
                    this.anniversaryChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The name of the contact's spouse.
        /// </summary>
        public string Spouse
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_GALTYPE, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Spouse, then checks hr before raising the event.
                int hr = this.IContact.set_Spouse(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.spouseChanged != null)
                {
                    this.spouseChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The names of the contact's children.
        /// </summary>
        public string Children
        {
            get
            {
                return (string)this.PropertyGet(PropertyId.PROPID_GALEXCHANGEDN, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Children with a single string, then checks hr before raising
                // the event.
                int hr = this.IContact.set_Children(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.childrenChanged != null)
                {
                    this.childrenChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The text in the note field of the contact.
        /// </summary>
        public string Body
        {
            get
            {
                // Reads PROPID_BODY, the text note. The ink version of the note is read through
                // BodyInk instead.
                return (string)this.PropertyGet(PropertyId.PROPID_BODY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_Body, then checks hr before raising the event.
                int hr = this.IContact.set_Body(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.bodyChanged != null)
                {
                    this.bodyChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Moves the contact's ink note between a managed byte array and a native blob through
        /// CeBlob. Unlike the string properties, reading and writing go through IContact in both
        /// directions, and setting it raises no change event.
        /// </summary>
        public byte[] BodyInk
        {
            get
            {
                // Allocates an 8-byte native buffer for get_BodyInk to fill. The finally block
                // frees it on both the normal and the exception path.
                IntPtr p = ComMarshal.AllocHGlobal(8);
                try
                {
                    // get_BodyInk fills the buffer in place. A failing HRESULT throws here, before
                    // the buffer is read.
                    int hr = this.IContact.get_BodyInk(p);
                    ComMarshal.ThrowExceptionForHR(hr);

                    // Builds a CeBlob from the filled buffer. Data is read before blob.Dispose is
                    // called, because the blob is not used after it is disposed.
                    CeBlob blob = CeBlob.FromHLocal(p);
                    byte[] result = blob.Data;
                    blob.Dispose();

                    return result;
                }
                finally
                {
                    // Frees the 8-byte buffer allocated above, whether the read succeeded or
                    // threw.
                    ComMarshal.FreeHGlobal(p);
                }
            }
            set
            {
                // Wraps the managed array in a CeBlob, converts it with ToHLocal into a native
                // buffer for set_BodyInk, then frees that buffer and disposes the blob.
                CeBlob blob = new CeBlob(value);

                IntPtr p = blob.ToHLocal();
                int hr = this.IContact.set_BodyInk(p);
                // The buffer is freed as soon as set_BodyInk returns, so the native call must be
                // finished with p by then.
                ComMarshal.FreeHGlobal(p);

                blob.Dispose();
                // A failing HRESULT throws only once both are released.
                ComMarshal.ThrowExceptionForHR(hr);
            }
        }

        /// <summary>
        /// Overrides the base's internal Oid by reading property 444 as VT_I4. The unboxing cast
        /// needs a boxed Int32 from PropertyGet.
        /// </summary>
        internal override int Oid
        {
            get
            {
                return (int)this.PropertyGet(444, VarEnum.VT_I4);
            }
        }

        /// <summary>
        /// The first name of the contact, phonetically encoded using Japanese Kana characters.
        /// </summary>
        public string YomiFirstName
        {
            get
            {
                // Reads PROPID_YOMIFIRSTNAME as a BSTR. It is separate from FirstName, so changing
                // one does not raise the other's event.
                return (string)this.PropertyGet(PropertyId.PROPID_YOMIFIRSTNAME, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_YomiFirstName, then checks hr before raising the event.
                int hr = this.IContact.set_YomiFirstName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.yomiFirstNameChanged != null)
                {
                    this.yomiFirstNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The last name of the contact, phonetically encoded using Japanese Kana characters.
        /// </summary>
        public string YomiLastName
        {
            get
            {
                // Reads PROPID_YOMILASTNAME as a BSTR.
                return (string)this.PropertyGet(PropertyId.PROPID_YOMILASTNAME, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_YomiLastName, then checks hr before raising the event.
                int hr = this.IContact.set_YomiLastName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.yomiLastNameChanged != null)
                {
                    this.yomiLastNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// The name of the company the contact belongs to, phonetically encoded using Japanese Kana characters.
        /// </summary>
        public string YomiCompanyName
        {
            get
            {
                // Reads PROPID_YOMICOMPANY, while CompanyName reads PROPID_COMPANY.
                return (string)this.PropertyGet(PropertyId.PROPID_YOMICOMPANY, VarEnum.VT_BSTR);
            }
            set
            {
                // Writes through set_YomiCompanyName, then checks hr before raising the event.
                int hr = this.IContact.set_YomiCompanyName(value);
                ComMarshal.ThrowExceptionForHR(hr);
                if (this.yomiCompanyNameChanged != null)
                {
                    this.yomiCompanyNameChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Saves the contact to the Pocket Outlook folder.
        /// </summary>
        public override void Update()
        {
            // The base Invoke sends numeric id 428 and returns its HRESULT. ThrowExceptionForHR
            // turns a failing one into an exception, so Update returns normally only when the call
            // succeeded.
            int hr = base.Invoke(428);
            ComMarshal.ThrowExceptionForHR(hr);
        }

        /// <summary>
        /// Deletes the contact from the Pocket Outlook folder.
        /// </summary>
        public override void Delete()
        {
            // Uses the same Invoke-then-throw pattern as Update, with id 432. This method does not
            // clear the wrapper's pointer.
            int hr = base.Invoke(432);
            ComMarshal.ThrowExceptionForHR(hr);
        }

        /// <summary>
        /// Show the Pocket Outlook dialog box for the contact.
        /// </summary>
        public override void ShowDialog()
        {
            // Uses the same Invoke-then-throw pattern with id 440. A failing HRESULT becomes an
            // exception once the call returns.
            int hr = base.Invoke(440);
            ComMarshal.ThrowExceptionForHR(hr);
        }

        /// <summary>
        /// Show the contact's address on Pocket Streets (2002 or later)
        /// </summary>
        public void FindOnMap()
        {
            // Narrows ItemId.Value to int for the native call. The cast is unchecked by default,
            // so a value outside the int range wraps instead of throwing. The result is passed by
            // ref, so the callee receives its address.
            int oid = (int)this.ItemId.Value;
            try
            {
                // Only the oid changes from call to call; the window handle argument and the two
                // other values are fixed.
                PocketOutlook.do_FindOnMap(IntPtr.Zero, 2, 1u, ref oid);
            }
            catch
            {
                // Any exception from the native call, whatever its cause, is replaced by an
                // ExternalException carrying this message.
                throw new ExternalException("Pocket Streets 2002 SP1 or later not found");
            }
        }

        /// <summary>
        /// Returns the <see cref="FileAs"/> field of the contact.
        /// </summary>
        public override string ToString()
        {
            // Returns FileAs, so showing a Contact as text costs one native property read and
            // yields whatever FileAs returns, including null.
            return this.FileAs;
        }

    }
}
