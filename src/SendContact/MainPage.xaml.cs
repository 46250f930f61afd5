/*
 * Sends one contact as a text card by SMS or email. The user picks a recipient by tapping the top
 * button for a phone number, holding it for an email address, or typing it. The user then picks
 * the contact to send, and a Contacts search by its number fills the card parts, which ShowCard
 * joins according to the checkboxes. Each chooser or search result updates shared recipient fields
 * and the three ok flags, and the two send buttons read these flags. Checkbox states are kept in
 * IsolatedStorageSettings as the strings "true"/"false", written only while the save checkbox is
 * on.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.IsolatedStorage;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using Microsoft.Phone.Controls;
using System.Globalization;
using System.Threading;
using System.Windows.Threading;
using Microsoft.Phone.Tasks;
using Microsoft.Phone.UserData;
using System.Text;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;

namespace SendContact
{
public partial class MainPage : PhoneApplicationPage
    {
    /// <summary>
    /// Set by SetLang from the UI culture; when false, SetLang replaces the default German texts
    /// below.
    /// </summary>
    bool Deutsch = true;
    /// <summary>
    /// Derived from the assembly's full name in the constructor; shown in the pivot title.
    /// </summary>
    string VersionNumber = "";
    /// <summary>
    /// Recipient data, filled by the chooser tasks, by the contact lookups that follow them, or by
    /// text typed into textBox1 and parsed in Set_Empfänger.
    /// </summary>
    string Empfänger_Name = "";
    string Empfänger_Nummer = "";
    string Empfänger_eMailAdresse = "";
    string Contact_Name = "";
    /// <summary>
    /// Card sections built by Contacts_SearchCompleted_Contact. They are cleared at the start of
    /// each search and joined by ShowCard in a fixed order.
    /// </summary>
    string Phones_Part = "";
    string Privat_Part = "";
    string Busines_Part = "";
    string Company_Part = "";
    string WWW_Part = "";
    /// <summary>
    /// The assembled card as displayed; before sending, tabs are dropped and a space is put after
    /// each colon.
    /// </summary>
    string Card_Text = "";
    /// <summary>
    /// Runs for two seconds after a recipient chooser is opened. While it is enabled, button1 click
    /// and hold return at once, and its Tick stops it again.
    /// </summary>
    DispatcherTimer Timer_ListLoaded = new DispatcherTimer();
    /// <summary>
    /// Gates for the send buttons: a send needs ContactCard_Text_ok plus the matching recipient
    /// flag.
    /// </summary>
    bool Empfänger_Nummer_ok = false;
    bool Empfänger_eMail_ok = false;
    bool ContactCard_Text_ok = false;
    /// <summary>
    /// Mirrors checkBox5. While it is true, each click on checkBox1, checkBox2 or checkBox4 writes
    /// all three states to settings.
    /// </summary>
    bool Save_Settings = false;
    /// <summary>
    /// Two separate number choosers so their Completed handlers differ: the first sets the
    /// recipient, the second picks the contact whose card is sent.
    /// </summary>
    PhoneNumberChooserTask phoneNumberChooserTask1;
    PhoneNumberChooserTask phoneNumberChooserTask2;
    EmailAddressChooserTask emailAddressChooserTask;
    /// <summary>
    /// Default German texts, replaced in SetLang when the UI culture is not German.
    /// </summary>
    String txt_Error = "Ein Fehler ist aufgetreten";
    String txt_An = "An: ";
    String txt_keine_eMail_Adresse_gefunden = "keine_eMail_Adresse_gefunden";
    String txt_Kontakt = "Kontakt: ";
    String txt_Addresse = "Addresse:";
    String txt_Website = "Webseite:";
    String txt_Kontakt_auswählen = "  Zu sendende Kontakt-\r\n  Karte auswählen...";
    String txt_Office = "Büro:  ";
    /// <summary>
    /// Substrings matched with Contains against the Kind names of phone numbers, addresses, emails
    /// and accounts. Any kind name that contains, for example, "Home" is treated as home data.
    /// </summary>
    String _privat = "Personal";
    String _work = "Work";
    String _Home = "Home";
    String _Mobile = "Mobile";
    String _Other = "Other";

        /// <summary>
        /// Wires the three chooser tasks and the timer, computes the version string, applies
        /// language and theme tweaks, and sets the initial button and card texts.
        /// </summary>
        public MainPage()
        {
            InitializeComponent();
            this.Loaded += new System.Windows.RoutedEventHandler(MainPage_Loaded);

            // Subscribing once here means each Completed handler runs for every later Show of its
            // task.
            this.phoneNumberChooserTask1 = new Microsoft.Phone.Tasks.PhoneNumberChooserTask();
            this.phoneNumberChooserTask1.Completed += new EventHandler<PhoneNumberResult>(this.NumberChooser_Empfänger_Completed);

            this.phoneNumberChooserTask2 = new Microsoft.Phone.Tasks.PhoneNumberChooserTask();
            this.phoneNumberChooserTask2.Completed += new EventHandler<PhoneNumberResult>(this.NumberChooser_Contact_Completed);

            this.emailAddressChooserTask = new Microsoft.Phone.Tasks.EmailAddressChooserTask();
            this.emailAddressChooserTask.Completed += new EventHandler<EmailResult>(this.emailAddressChooserTask_Completed);

            // Two seconds during which repeated recipient picks are ignored.
            Timer_ListLoaded.Interval = new TimeSpan(0, 0, 2);
            Timer_ListLoaded.Tick += new EventHandler(Timer_ListLoaded_Tick);   
    
            string Version = System.Reflection.Assembly.GetExecutingAssembly().FullName;
            VersionNumber = Version.Split('=')[1].Split(',')[0];
            if (VersionNumber.Length > 2) 
                {
                VersionNumber = VersionNumber.Remove(VersionNumber.Length - 2);
                }
             
            // SetLang writes VersionNumber into the title, so the version has to be computed
            // first; the title is set again at the end of the constructor.
            SetLang();
            // The background resource is read as a string. Any value other than opaque black
            // "#FF000000" gets a tinted border2 and extra margins on border2 to border4.
            string Skin = System.Convert.ToString(Application.Current.Resources["PhoneBackgroundColor"]);
            if (!Skin.Contains("#FF000000"))
                {
                border2.Background = new SolidColorBrush(Color.FromArgb(125, 120, 120, 255));
                border2.Margin = new Thickness(5, 0, 5, 0);
                border3.Margin = new Thickness(5, 4, 5, 0);
                border4.Margin = new Thickness(5, 4, 5, 0);
                }

            // A numeric input scope so the on-screen keyboard opens with digits for typed phone
            // numbers.
            InputScope Phones = new InputScope();
            InputScopeName Phone = new InputScopeName();
            Phone.NameValue = InputScopeNameValue.Number;
            Phones.Names.Add(Phone);
            // The button label ends with a fixed hint about tap and hold that is shown whatever
            // the language.
            button1.Content = txt_An + "   单击=短信    长按=邮件地址";
            textBox1.InputScope = Phones;

            textBlock1.Text = "\r\n"+txt_Kontakt_auswählen;
            // Overwrites the title SetLang may have set, with the same text.
            MainPivot.Title = "通过短信/邮件发送联系人" + "\t\t\t\t\t\t" + VersionNumber;
            }

        void MainPage_UnLoaded(object sender, RoutedEventArgs e)
            {

            }


        /// <summary>
        /// Restores checkbox states saved earlier. A key that is missing leaves the XAML default,
        /// and any stored value other than "true" unchecks the box. Only the "Save" key also sets
        /// Save_Settings, so later checkbox clicks persist again.
        /// </summary>
        void MainPage_Loaded(object sender, RoutedEventArgs e)
            {
                  
            IsolatedStorageSettings settings = IsolatedStorageSettings.ApplicationSettings;
            {
            if (settings.Contains("Save"))
                {
                object myObject = settings["Save"];
                string myString = myObject.ToString();
                if (myString.ToString() == "true")
                    {
                    checkBox5.IsChecked = true;
                    Save_Settings = true;
                    }
                else
                    {
                    checkBox5.IsChecked = false;
                    Save_Settings = false;
                    }
                }
            }

            if (settings.Contains("Privat"))
                {
                object myObject = settings["Privat"];
                string myString = myObject.ToString();
                if (myString.ToString() == "true")
                    {
                    checkBox1.IsChecked = true;
                    }
                else
                    {
                    checkBox1.IsChecked = false;
                    }
                }

            if (settings.Contains("Business"))
                {
                object myObject = settings["Business"];
                string myString = myObject.ToString();
                if (myString.ToString() == "true")
                    {
                    checkBox2.IsChecked = true;
                    }
                else
                    {
                    checkBox2.IsChecked = false;
                    }
                }

            if (settings.Contains("www"))
                {
                object myObject = settings["www"];
                string myString = myObject.ToString();
                if (myString.ToString() == "true")
                    {
                    checkBox4.IsChecked = true;
                    }
                else
                    {
                    checkBox4.IsChecked = false;
                    }
                }
            }

        /// <summary>
        /// Ends the two-second lock so button1 accepts a new pick.
        /// </summary>
        void Timer_ListLoaded_Tick(object sender, System.EventArgs e)
            {
            Timer_ListLoaded.Stop();
            }

        /// <summary>
        /// Chooses German when the UI culture's display name contains "Deutsch"; otherwise it
        /// replaces titles, headers, button and checkbox labels and the txt_ texts.
        /// </summary>
        void SetLang()
            {
            System.Globalization.CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            var culture_ui = Thread.CurrentThread.CurrentUICulture;
            if (culture_ui.DisplayName.Contains("Deutsch"))
                Deutsch = true;
            else
                Deutsch = false;
          
            if (Deutsch == false)
                {
                MainPivot.Title = "通过短信/邮件发送联系人"+"\t\t\t\t\t\t"+VersionNumber;
                KontaktPivot.Header = "联系人";
                SetupPivot.Header ="设置";
                txt_Error = "出现错误";
                txt_An = "到: ";
                txt_keine_eMail_Adresse_gefunden = "未发现电子邮件地址";
                txt_Addresse = "地址:    ";
                txt_Kontakt = "联系人: ";
                txt_Website = "网站:  ";
                txt_Kontakt_auswählen = "点击这里选择要发送的联系人卡片\r\n汉化制作:示例译者\r\n更多汉化软件请访问:\r\n示例网 - bbs.translations.example";
                txt_Office = "办公室:";
                button2.Content = "通过邮件发送";
                button3.Content = "通过短信发送";
                button5.Content ="评论SendContact - 书写反馈";
                checkBox1.Content = "私人数据";
                checkBox2.Content= "商业数据";
                checkBox4.Content="网站网址";
                checkBox3.Content="发送照片";
                checkBox5.Content = "保存设置";
                }
            }

        // Klick  = Telefonnummer
        private void button1_Click(object sender, RoutedEventArgs e)
            {
            if (Timer_ListLoaded.IsEnabled) return; // Programm soll nicht neu aufrufbar sein, wenn die Liste nicht geladen wurde (oder Fehler beim Laden der Simliste vorliegt).
            // Clears all recipient state before the chooser opens. A cancelled pick therefore
            // leaves no recipient, because the Completed handler changes nothing on cancel.
            button3.Foreground = new SolidColorBrush(Colors.Black);
            button2.Foreground = new SolidColorBrush(Colors.Black);
            textBox1.Text = "";
            button1.Content = "";
            Empfänger_Nummer = "";
            Empfänger_Name = "";
            Empfänger_eMailAdresse = "";
            Empfänger_eMail_ok = false;
            Empfänger_Nummer_ok = false;
            // Exceptions from Show are swallowed, and the timer below still starts.
            try
                {
                phoneNumberChooserTask1.Show();
                }
            catch
                {
                }
            Timer_ListLoaded.Start(); // falls die Simliste garkeine oder nur schlecht gespeicherte Kontakte enthält.
            }

        // Hold = EMailAdresse   
        private void button1_Hold(object sender, GestureEventArgs e)
            {
            if (Timer_ListLoaded.IsEnabled)
                return; // Programm soll nicht neu aufrufbar sein, wenn die Liste nicht geladen wurde (oder Fehler beim Laden der Simliste vorliegt).
            // Same reset as for a tap, but the email chooser is opened instead.
            button3.Foreground = new SolidColorBrush(Colors.Black);
            button2.Foreground = new SolidColorBrush(Colors.Black);
            textBox1.Text = "";
            button1.Content = "";
            Empfänger_Nummer = "";
            Empfänger_Name = "";
            Empfänger_eMailAdresse = "";
            Empfänger_eMail_ok = false;
            Empfänger_Nummer_ok = false;
            try
                {
                emailAddressChooserTask.Show();
                }
            catch
                {
                }
            Timer_ListLoaded.Start(); // falls die Simliste garkeine oder nur schlecht gespeicherte Kontakte enthält.
            }

        // Telefonnummer
        private void NumberChooser_Empfänger_Completed(object sender, PhoneNumberResult e)
            {
            if (e.TaskResult == TaskResult.OK)
                {
                Empfänger_Nummer = e.PhoneNumber;
                Empfänger_Name = e.DisplayName;
                
                string temp = Empfänger_Name+" "+ Empfänger_Nummer;

                if (temp.Length < 30)
                    temp = txt_An + temp;

                button1.Content = temp;
                textBox1.Text = Empfänger_Nummer;

                // Numbers of four or more characters count as valid and start a contact search by
                // that number to also find an email address; shorter ones set the flag to false
                // and skip the search.
                if (Empfänger_Nummer.Length > 3) 
                    {
                    Empfänger_Nummer_ok = true;
                    
                    // Ist diese Telefonnummer auch in der Kontaktliste vorhanden ?
                    // Problem: Ist eine Telefonnummer mehrfach vorhanden, wird die 
                    // erste (im Datenbestand sortierte Liste) Email-Adresse genommen.
                    Contacts ctReceiver = new Contacts();
                    ctReceiver.SearchCompleted += new EventHandler<ContactsSearchEventArgs>(EMail_SearchCompleted_Empfänger);
                    ctReceiver.SearchAsync(Empfänger_Nummer, FilterKind.PhoneNumber, null);
                    }
                else
                    {
                    Empfänger_Nummer_ok = false;
                    }
                }
            }

        // EmailAdresse
        void emailAddressChooserTask_Completed(object sender, EmailResult e)
            {
            if (e.TaskResult == TaskResult.OK)
                {
                Empfänger_eMailAdresse = e.Email;

                // Ist diese eMail Adresse auch in der Kontaktliste vorhanden ?
                // Problem: Ist eine eMail Adresse mehrfach vorhanden, wird die 
                // erste (im Datenbestand sortierte Liste) Telefonnummer genommen.
                string temp = Empfänger_eMailAdresse;
                button1.Content = temp;
                textBox1.Text = temp;
                Empfänger_eMail_ok = true;

                Contacts ctReceiver = new Contacts();
                ctReceiver.SearchCompleted += new EventHandler<ContactsSearchEventArgs>(Number_SearchCompleted_Empfänger);
                ctReceiver.SearchAsync(Empfänger_eMailAdresse, FilterKind.EmailAddress, null);
                }
            else
                {
                Empfänger_eMail_ok = false;
                }
            }

        /// <summary>
        /// Takes the first email of the first matching contact that has any, then calls
        /// Set_Empfänger, which rechecks the number still held in textBox1.
        /// </summary>
        void EMail_SearchCompleted_Empfänger(object sender, ContactsSearchEventArgs e)
            {
            try
                {
                StringBuilder builder = new StringBuilder();
                // The loop ends after its first pass, so at most one address is appended.
                foreach (Contact c in e.Results.Where(r => r.EmailAddresses.Any()))
                    {
                    builder.AppendLine(c.EmailAddresses.First().EmailAddress);
                    break;
                    }
                Empfänger_eMailAdresse = builder.ToString();
                // AppendLine adds a two-character line break, which this strips. When no contact
                // has an email, the builder is empty and Remove(-2) throws; the catch turns that
                // into Empfänger_eMail_ok = false.
                Empfänger_eMailAdresse = Empfänger_eMailAdresse.Remove(Empfänger_eMailAdresse.Length - 2);
                if (Empfänger_eMailAdresse.Length > 0)
                    {
                    Empfänger_eMail_ok = true;
                    }
                else
                    {
                    Empfänger_eMail_ok = false;
                    }
                }
            catch(Exception )
                {
                Empfänger_eMail_ok = false;
                }
            Set_Empfänger();
            }

        /// <summary>
        /// Mirror of the email lookup: it takes the first phone number of the first matching
        /// contact, then calls Set_Empfänger, which marks the typed or chosen email valid again.
        /// </summary>
        void Number_SearchCompleted_Empfänger(object sender, ContactsSearchEventArgs e)
            {
            try
                {
                StringBuilder builder = new StringBuilder();
                foreach (Contact c in e.Results.Where(r => r.PhoneNumbers.Any()))
                    {
                    builder.AppendLine(c.PhoneNumbers.First().PhoneNumber);
                    break;
                    }
                Empfänger_Nummer = builder.ToString();
                // Same trailing line-break trim. With no number found, Remove throws and the catch
                // clears the number flag.
                Empfänger_Nummer = Empfänger_Nummer.Remove(Empfänger_Nummer.Length - 2);
                if (Empfänger_Nummer.Length > 0)
                    {
                    Empfänger_Nummer_ok = true;
                    }
                else
                    {
                    Empfänger_Nummer_ok = false;
                    }
                }
            catch (Exception )
                {
                Empfänger_Nummer_ok = false;
                }
            Set_Empfänger();
            }

        // Event to Show the Contact Picker
        void Message_Tab(object sender, GestureEventArgs e)
            {
            try
                {
                phoneNumberChooserTask2.Show();
                }
            catch(Exception )
                {
                MessageBox.Show(txt_Error);
                }
            }

        // Telefonnummer
        private void NumberChooser_Contact_Completed(object sender, PhoneNumberResult e)
            {
            if (e.TaskResult == TaskResult.OK)
                {
                // Switches from the larger prompt layout to the card's font size.
                textBlock1.FontSize = 25;
                string Kontakt_Nummer = e.PhoneNumber;
                Contact_Name = e.DisplayName;
                Contacts ctReceiver = new Contacts();
                ctReceiver.SearchCompleted += new EventHandler<ContactsSearchEventArgs>(Contacts_SearchCompleted_Contact);
                ctReceiver.SearchAsync(Kontakt_Nummer, FilterKind.PhoneNumber, null);
                // The image stays hidden until the picture search supplies a photo.
                image1.Visibility = Visibility.Collapsed;
                Contacts pic = new Contacts();
                pic.SearchCompleted += new EventHandler<ContactsSearchEventArgs>(Contacts_SearchCompleted_Picture);
                pic.SearchAsync(Kontakt_Nummer, FilterKind.PhoneNumber, null);
                }
            }

        /// <summary>
        /// Shows the photo of the first matching contact. Any exception, for example when there is
        /// no result or the picture cannot be read, hides the image instead.
        /// </summary>
        void Contacts_SearchCompleted_Picture(object sender, ContactsSearchEventArgs e)
            {
            try
                {
                Contact cont = e.Results.First();
                BitmapImage img = new BitmapImage();
                img.SetSource(cont.GetPicture());
                image1.Visibility = Visibility.Visible;
                image1.Source = img;
                }
            catch
                {
                image1.Visibility = Visibility.Collapsed;
                }
            }


        /// <summary>
        /// Rebuilds every card section from all contacts that match the number, so several contacts
        /// sharing a number are combined. Home and work data are only collected while checkBox1 or
        /// checkBox2 is checked at the time of the search. Clicking a box later only rejoins the
        /// sections already built, and nothing new is collected until a contact is picked again.
        /// </summary>
        void Contacts_SearchCompleted_Contact(object sender, ContactsSearchEventArgs e)
            {
            Phones_Part = "";
            Privat_Part = "";
            Busines_Part = "";
            WWW_Part = "";
            Company_Part = "";
            foreach (Contact cont in e.Results)
                {
                // Each category has its own try, so an exception in one category drops only the
                // rest of that category for this contact.
                try
                    {
                    int AnzahlNummern = cont.PhoneNumbers.Count();
                    for (int n = 0; n < AnzahlNummern; ++n)
                        {
                        string tel_art = cont.PhoneNumbers.ElementAt(n).Kind.ToString();
                        string tel_nummer = cont.PhoneNumbers.ElementAt(n).PhoneNumber;
                        // Values of one character or less are skipped; the same rule applies to
                        // every category below.
                        if (tel_nummer.Length > 1)
                            {
                            // Mobile numbers go to Phones_Part without any checkbox check, so
                            // ShowCard always includes them.
                            if (tel_art.Contains(_Mobile)) Phones_Part += "手机:" + "\t\t\t" + tel_nummer + "\r\n";
                            if (tel_art.Contains(_Home) && (bool)checkBox1.IsChecked) Privat_Part += "电话:" + "\t\t\t\t" + tel_nummer + "\r\n";
                            if (tel_art.Contains(_work) && (bool)checkBox2.IsChecked) Busines_Part += "电话:" + "\t\t\t\t" + tel_nummer + "\r\n";
                            }
                    }
                    }
                catch
                    {
                    }

                try
                    {
                    // Postal addresses: when both city and street are longer than one character
                    // they form one line "city street"; otherwise each one that qualifies gets its
                    // own line. Example: city "Bonn" and an empty street give only the city line.
                    int AnzahlEMailAdressen = cont.Addresses.Count();
                    for (int n = 0; n < AnzahlEMailAdressen; ++n)
                        {
                        string tel_art = cont.Addresses.ElementAt(n).Kind.ToString();
                        string tel_stadt = cont.Addresses.ElementAt(n).PhysicalAddress.City;
                        string tel_str = cont.Addresses.ElementAt(n).PhysicalAddress.AddressLine1;
                        if (tel_stadt.Length > 1 & tel_str.Length > 1)
                            {
                            if (tel_art.Contains(_Home) && checkBox1.IsChecked == true) Privat_Part += txt_Addresse + "\t" + tel_stadt + " " + tel_str + "\r\n";
                            if (tel_art.Contains(_work) && checkBox2.IsChecked == true) Busines_Part += txt_Addresse + "\t" + tel_stadt + " " + tel_str + "\r\n";
                            }
                        else
                            {
                            if (tel_stadt.Length > 1)
                                {
                                if (tel_art.Contains(_Home) && checkBox1.IsChecked == true) Privat_Part += txt_Addresse + "\t" + tel_stadt + "\r\n";
                                if (tel_art.Contains(_work) && checkBox2.IsChecked == true) Busines_Part += txt_Addresse + "\t" + tel_stadt + "\r\n";
                                }
                            if (tel_str.Length > 1)
                                {
                                if (tel_art.Contains(_Home) && checkBox1.IsChecked == true) Privat_Part += txt_Addresse + "\t" + tel_str + "\r\n";
                                if (tel_art.Contains(_work) && checkBox2.IsChecked == true) Busines_Part += txt_Addresse + "\t" + tel_str + "\r\n";
                                }
                            }
                        }
                    }
                catch
                    {
                    }

                try
                    {
                    // Email kinds containing "Personal" or "Other" go to the private section, and
                    // kinds containing "Work" go to the business section.
                    int AnzahlEMailAdressen = cont.EmailAddresses.Count();
                    for (int n = 0; n < AnzahlEMailAdressen; ++n)
                        {
                        string tel_art = cont.EmailAddresses.ElementAt(n).Kind.ToString();
                        string tel_nummer = cont.EmailAddresses.ElementAt(n).EmailAddress;
                        if (tel_nummer.Length > 1)
                            {
                            if (tel_art.Contains(_privat) && checkBox1.IsChecked == true) Privat_Part += "邮箱:" + "\t\t\t" + tel_nummer + "\r\n";
                            if (tel_art.Contains(_Other) && checkBox1.IsChecked == true) Privat_Part += "邮箱:" + "\t\t\t" + tel_nummer + "\r\n";
                            if (tel_art.Contains(_work) && checkBox2.IsChecked == true) Busines_Part += "邮箱:" + "\t\t\t" + tel_nummer + "\r\n";
                            }
                        }
                    }
                catch
                    {
                    }


                try
                    {
                    // Websites are collected without a checkbox check; ShowCard includes them only
                    // when checkBox4 is checked.
                    int Anzahl = cont.Websites.Count();
                    for (int n = 0; n < Anzahl; ++n)
                        {
                        string tel_art = cont.Websites.ElementAt(n);
                        if (tel_art.Length > 1)
                            WWW_Part += txt_Website + "\t" + tel_art + "\r\n";
                        }
                    }
                catch
                    {
                    }


                try
                    {
                    // Accounts are sorted by kind the same way as emails, into private or
                    // business.
                    int AnzahlDienste = cont.Accounts.Count();
                    for (int n = 0; n < AnzahlDienste; ++n)
                        {
                        string Dienste_art = cont.Accounts.ElementAt(n).Kind.ToString();
                        string Dienste_bez = cont.Accounts.ElementAt(n).Name;
                        if (Dienste_bez.Length > 1)
                            {
                            if (Dienste_art.Contains(_privat) && checkBox1.IsChecked == true) Privat_Part += "账户:" + "\t" + Dienste_bez + "\r\n";
                            if (Dienste_art.Contains(_work) && checkBox2.IsChecked == true) Busines_Part += "账户:" + "\t" + Dienste_bez + "\r\n";
                            }
                        }
                    }
                catch
                    {
                    }


                try
                    {
                    // Company names are appended with the office label and no line break between
                    // them. The second loop then adds the office locations, so one company N at
                    // location L gives label, tabs, "N L".
                    int AnzahlFirmen = cont.Companies.Count();
                    for (int n = 0; n < AnzahlFirmen; ++n)
                        {
                        string Firma = cont.Companies.ElementAt(n).CompanyName;
                        if (Firma.Length > 1)
                            Company_Part += txt_Office + "\t\t\t" + Firma;
                        }
                    }
                catch
                    {
                    }
                try
                    {
                    int AnzahlFirmen = cont.Companies.Count();
                    for (int n = 0; n < AnzahlFirmen; ++n)
                        {
                        string Firma = cont.Companies.ElementAt(n).OfficeLocation;
                        if (Firma.Length > 1)
                            Company_Part += " "+ Firma;
                        }
                    }
                catch
                    {
                    }
                }
            // Runs once, after all matching contacts are merged.
            ShowCard();
            }

        /// <summary>
        /// Does nothing until a contact has been chosen. Otherwise it joins name, mobile numbers,
        /// private data (checkBox1), company and business data (checkBox2) and websites (checkBox4)
        /// in that order, and marks the card as ready.
        /// </summary>
        void ShowCard()
            {
            if (Contact_Name.Length > 0)
                {
                Card_Text = "姓名:" + "\t\t\t" + Contact_Name + "\r\n";
                Card_Text += Phones_Part;
                if ((bool)checkBox1.IsChecked)
                    {
                    Card_Text += Privat_Part;
                    }
                if ((bool)checkBox2.IsChecked)
                    {
                    if (Company_Part.Length > 0)
                        Card_Text += Company_Part + "\r\n";
                    Card_Text += Busines_Part;
                    }
                if ((bool)checkBox4.IsChecked)
                    {
                    Card_Text += WWW_Part;
                    }


                textBlock1.Text = Card_Text;
                // Only the displayed text loses its last two characters, the trailing line break,
                // when it is taller than 350; Card_Text keeps them for sending.
                if (textBlock1.ActualHeight > 350)
                    {
                    textBlock1.Text = Card_Text.Remove(Card_Text.Length - 2);
                    }
                ContactCard_Text_ok = true;
                // A card taller than 400 hides the photo to leave room for the text.
                if (textBlock1.ActualHeight > 400)
                    {
                    image1.Visibility = Visibility.Collapsed;
                    }
                else
                    {
                    image1.Visibility = Visibility.Visible;
                    }

                // The click sound confirms that both a recipient and a card are ready;
                // Set_Empfänger plays it under the same condition.
                if ((Empfänger_eMail_ok | Empfänger_Nummer_ok) & ContactCard_Text_ok)
                    PlaySound("Click.wav");
                }
            }

        // Send to EMail
        private void button2_Click(object sender, RoutedEventArgs e)
            {
            if (ContactCard_Text_ok)
                {
                if (Empfänger_eMail_ok)
                    {
                    EmailComposeTask task = new EmailComposeTask();
                    task.To = Empfänger_eMailAdresse;
                    task.Subject = txt_Kontakt + Contact_Name;
                    // Example: "Webseite:\tx" becomes "Webseite:x" and then "Webseite: x".
                    string temp = Card_Text.Replace("\t", "");
                    task.Body = temp.Replace(":", ": ");
                    task.Show();
                    }
                else
                    {
                    // Switches the text box to email input; Write_eMailAdr stops the KeyUp handler
                    // from trimming characters that report Key.Unknown.
                    Empfänger_Nummer_ok = false;
                    InputScope Phones = new InputScope();
                    InputScopeName Phone = new InputScopeName();
                    Phone.NameValue = InputScopeNameValue.EmailSmtpAddress;
                    Phones.Names.Add(Phone);
                    textBox1.InputScope = Phones;
                    textBox1.Text = "";
                    textBox1.Visibility = Visibility.Visible;
                    button1.Visibility = Visibility.Collapsed;
                    textBox1.Focus();
                    Write_eMailAdr = true;
                    }
                }
            else
                {
                try
                    {
                    phoneNumberChooserTask2.Show();
                    }
                catch
                    {
                    }
                }
            }

        // Send to SMS
        private void button3_Click(object sender, RoutedEventArgs e)
            {
            if (ContactCard_Text_ok)
                {
                if (Empfänger_Nummer_ok)
                    {
                    SmsComposeTask task = new SmsComposeTask();
                    task.To = Empfänger_Nummer;
                    string temp = Card_Text.Replace("\t", "");
                    task.Body = temp.Replace(":", ": ");
                    task.Show();
                    }
                else
                    {
                    Empfänger_eMail_ok = false;

                    InputScope Phones = new InputScope();
                    InputScopeName Phone = new InputScopeName();
                    Phone.NameValue = InputScopeNameValue.NumberFullWidth;
                    Phones.Names.Add(Phone);
                    textBox1.InputScope = Phones;
                    textBox1.Text = "";
                    textBox1.Visibility = Visibility.Visible;
                    button1.Visibility = Visibility.Collapsed;
                    textBox1.Focus();
                    // Number mode: the KeyUp handler may now trim characters that report
                    // Key.Unknown.
                    Write_eMailAdr = false;
                    }
                }
            else
                {
                try
                    {
                    phoneNumberChooserTask2.Show();
                    }
                catch
                    {
                    }
                }
            }


        /// <summary>
        /// Redisplays the card from the sections already built, then saves the checkbox states if
        /// saving is on.
        /// </summary>
        private void checkbox1_Click(object sender, RoutedEventArgs e)
            {
            ShowCard();
            if (Save_Settings) SaveSettings();
            }

        private void checkbox2_Click(object sender, RoutedEventArgs e)
            {
            ShowCard();
            if (Save_Settings) SaveSettings();
            }

        private void checkbox4_Click(object sender, RoutedEventArgs e)
            {
            ShowCard();
            if (Save_Settings) SaveSettings();
            }

        /// <summary>
        /// Always writes the "Save" key, even when switching saving off, so the choice itself
        /// survives a restart.
        /// </summary>
        private void checkbox5_Click(object sender, RoutedEventArgs e)
            {
            if (SaveSettings_Setting())
                Save_Settings = true;
            else
                Save_Settings = false;
            }

        /// <summary>
        /// Writes the three checkbox states as "true"/"false" strings. Contains decides between
        /// overwriting an existing key and Add, which would fail for a key that is already present.
        /// MainPage_Loaded reads the same keys back.
        /// </summary>
        void SaveSettings()
            {
            IsolatedStorageSettings settings = IsolatedStorageSettings.ApplicationSettings;
            {
            if ((bool)checkBox1.IsChecked)
                {
                if (settings.Contains("Privat"))
                    {
                    settings["Privat"] = "true";
                    }
                else
                    {
                    settings.Add("Privat", "true");
                    }
                }
            else
                {
                if (settings.Contains("Privat"))
                    {
                    settings["Privat"] = "false";
                    }
                else
                    {
                    settings.Add("Privat", "false");
                    }
                }


            if ((bool)checkBox2.IsChecked)
                {
                if (settings.Contains("Business"))
                    {
                    settings["Business"] = "true";
                    }
                else
                    {
                    settings.Add("Business", "true");
                    }
                }
            else
                {
                if (settings.Contains("Business"))
                    {
                    settings["Business"] = "false";
                    }
                else
                    {
                    settings.Add("Business", "false");
                    }
                }

            if ((bool)checkBox4.IsChecked)
                {
                if (settings.Contains("www"))
                    {
                    settings["www"] = "true";
                    }
                else
                    {
                    settings.Add("www", "true");
                    }
                }
            else
                {
                if (settings.Contains("www"))
                    {
                    settings["www"] = "false";
                    }
                else
                    {
                    settings.Add("www", "false");
                    }
                }
            }
            }

        /// <summary>
        /// Stores checkBox5's state under "Save" and returns it, so the caller can update
        /// Save_Settings.
        /// </summary>
        bool SaveSettings_Setting()
            {
            IsolatedStorageSettings settings = IsolatedStorageSettings.ApplicationSettings;
            {
            if ((bool)checkBox5.IsChecked)
                {
                if (settings.Contains("Save"))
                    {
                    settings["Save"] = "true";
                    }
                else
                    {
                    settings.Add("Save", "true");
                    }
                return true;
                }
            else
                {
                if (settings.Contains("Save"))
                    {
                    settings["Save"] = "false";
                    }
                else
                    {
                    settings.Add("Save", "false");
                    }
                return false;
                }
            }
            }
            
            
        // Send me an email with feedback
        private void button4_Click(object sender, RoutedEventArgs e)
            {
            EmailComposeTask email = new EmailComposeTask();
            email.To = "feedback@contact-app.example";
            email.Body = "";
            email.Subject = "SendContact-App";
            email.Show();
            }

        // Link to the MarketPlaceReview
        private void button5_Click(object sender, RoutedEventArgs e)
            {
            try
                {
                MarketplaceReviewTask task = new MarketplaceReviewTask();
                task.Show();
                }
            catch
                {
                }
            }

        //Telefonnummer per keyboard
        private void textBox1_LostFocus(object sender, RoutedEventArgs e)
            {
            button1.Content = textBox1.Text;
            textBox1.Visibility = Visibility.Collapsed;
            button1.Visibility = Visibility.Visible;
            Set_Empfänger();
            }

        //Telefonnummer per keyboard
        private void textBox1_KeyUp(object sender, KeyEventArgs e)
            {

            if (e.Key == Key.Enter)
                {
                this.Focus();
                Set_Empfänger();
                button1.Content = textBox1.Text;
                textBox1.Visibility = Visibility.Collapsed;
                button1.Visibility = Visibility.Visible;
                }

            if (e.Key == Key.Unknown && this.textBox1.Text.Length > 0 & !Write_eMailAdr)
                {
                this.Focus();
                textBox1.Text = textBox1.Text.Remove(textBox1.Text.Length - 1);
                Set_Empfänger();
                button1.Content = textBox1.Text;
                textBox1.Visibility = Visibility.Collapsed;
                button1.Visibility = Visibility.Visible;
                }
            if (this.textBox1.Text.Length == 0 & e.Key == Key.Back)
                {
                this.Focus();
                button1.Content = txt_An;
                textBox1.Visibility = Visibility.Collapsed;
                button1.Visibility = Visibility.Visible;
                }
            }

        /// <summary>
        /// True while the text box expects an email address; set by the send buttons.
        /// </summary>
        bool Write_eMailAdr = false;
        /// <summary>
        /// Parses textBox1 into a recipient and colors the send buttons. It resets the input scope
        /// to numbers, strips and re-adds the "An:" prefix, and treats text containing "@" as an
        /// email and anything else as a number. Example: "An: 0171" gives "0171", four characters,
        /// so it is a valid number. Text of three characters or less leaves the flags unchanged but
        /// turns both buttons black.
        /// </summary>
        bool Set_Empfänger()
            {
            InputScope Phones = new InputScope();
            InputScopeName Phone = new InputScopeName();
            Phone.NameValue = InputScopeNameValue.Number;
            Phones.Names.Add(Phone);
            textBox1.InputScope = Phones;

            if (textBox1.Text.Length > 3)
                {
                // The remainder is taken before the prefix is added back, so only the address or
                // number itself is stored.
                string temp = textBox1.Text.Replace(txt_An, "");
                if (!textBox1.Text.Contains(txt_An))
                    textBox1.Text=txt_An+textBox1.Text;
                if (temp.Length > 3)
                    {
                    if (temp.Contains(@"@"))
                        {
                        Empfänger_eMailAdresse = temp;
                        Empfänger_eMail_ok = true;
                        }
                    else
                        {
                        Empfänger_Nummer = temp;
                        Empfänger_Nummer_ok = true;
                        }
                    }
                else
                    {
                    // A remainder of three characters or less, for example "An: a@b", clears both
                    // recipient flags.
                    Empfänger_Nummer_ok = false;
                    Empfänger_eMail_ok = false;
                    }
                    
                if (Empfänger_Nummer_ok)
                    {
                    button3.Foreground = new SolidColorBrush(Colors.Blue);
                    }
                else
                    {
                    button3.Foreground = new SolidColorBrush(Colors.Black);
                    }

                if (Empfänger_eMail_ok)
                    {
                    button2.Foreground = new SolidColorBrush(Colors.Blue);
                    }
                else
                    {
                    button2.Foreground = new SolidColorBrush(Colors.Black);
                    }
                if ((Empfänger_eMail_ok | Empfänger_Nummer_ok) & ContactCard_Text_ok)
                    PlaySound("Click.wav");
                // Returns whether the text was long enough to be parsed.
                return true;
                }
            else
                {
                button3.Foreground = new SolidColorBrush(Colors.Black);
                button2.Foreground = new SolidColorBrush(Colors.Black);
                return false;
                }
            }

        //Audiodatei abspielen
        void PlaySound(string wavefile)
            {
            System.IO.Stream stream = TitleContainer.OpenStream(("Sound/" + wavefile));
            SoundEffect sound = SoundEffect.FromStream(stream);
            stream.Dispose();
            FrameworkDispatcher.Update();
            sound.Play();
            }
        }
    }
