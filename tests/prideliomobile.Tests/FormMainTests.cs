using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using pridelio.mobile;
using Xunit;

namespace prideliomobile.Tests
{
    [Collection("server")]
    public class FormMainTests : ServerTests
    {
        const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;

        static object Field(Form form, string name)
        {
            return typeof(MobileStub.formMain).GetField(name, Private).GetValue(form);
        }

        static void Call(Form form, string name, params object[] args)
        {
            typeof(MobileStub.formMain).GetMethod(name, Private).Invoke(form, args);
        }

        // The teacher's Results tab: picking the class lists its students, picking the lesson fills
        // in each one's work status, matched by student id.
        [Fact]
        public void ResultsTabShowsEachStudentsWorkStatus()
        {
            MobileClient teacher, student;
            JSONClass cls;
            JSONLesson lesson;
            Classroom(out teacher, out student, out cls, out lesson);
            student.DownloadLessonFiles(lesson.lessonId, lesson.password);
            MobileClient other = SignedIn(false, "Olga Other");
            other.ActivateClass(cls.activationCode);

            using (MobileStub.formMain form = new MobileStub.formMain())
            {
                typeof(MobileStub.formMain).GetField("comms", Private).SetValue(form, teacher);
                typeof(MobileStub.formMain).GetField("usrProfile", Private).SetValue(form, teacher.userProfile);
                Call(form, "PopulateClasses", teacher.userProfile.id, teacher.userProfile.type);
                ((ComboBox)Field(form, "cbLessonsClass")).SelectedIndex = 0;
                Call(form, "cbLessonsClass_SelectionChangeCommitted", null, null);
                ((ComboBox)Field(form, "cbResultsLesson")).SelectedIndex = 0;
                Call(form, "cbResultsLesson_SelectionChangeCommitted", null, null);

                ListViewItem[] rows = ((ListView)Field(form, "lbResults")).Items.Cast<ListViewItem>().OrderBy(r => r.Text).ToArray();
                Assert.Equal(new[] { "Olga Other", "Sam Student" }, rows.Select(r => r.Text));
                Assert.Equal(MobileTool.GetVerbalStatus(JSONConstants.statusNew), rows[0].SubItems[1].Text);
                Assert.Equal(MobileTool.GetVerbalStatus(JSONConstants.statusInProgress), rows[1].SubItems[1].Text);
                Assert.NotEqual("Aucune", rows[1].SubItems[4].Text);
            }
        }

        // The teacher's form with a class committed on the Results tab and no class row picked.
        static MobileStub.formMain ResultsClassCommitted(MobileClient teacher)
        {
            MobileStub.formMain form = new MobileStub.formMain();
            typeof(MobileStub.formMain).GetField("comms", Private).SetValue(form, teacher);
            typeof(MobileStub.formMain).GetField("usrProfile", Private).SetValue(form, teacher.userProfile);
            Call(form, "PopulateClasses", teacher.userProfile.id, teacher.userProfile.type);
            ((ComboBox)Field(form, "cbLessonsClass")).SelectedIndex = 0;
            Call(form, "cbLessonsClass_SelectionChangeCommitted", null, null);
            return form;
        }

        // Mono's list view keeps a selection only once its window is made.
        static ListView PickFirst(Form form, string list)
        {
            ListView view = (ListView)Field(form, list);
            Assert.NotEqual(System.IntPtr.Zero, view.Handle);
            view.Items[0].Selected = true;
            return view;
        }

        // A lesson listed through the Results tab's class is deleted, and that class's lessons reload.
        [Fact]
        public void DeletesALessonListedThroughTheResultsClass()
        {
            MobileClient teacher, student;
            JSONClass cls;
            JSONLesson lesson;
            Classroom(out teacher, out student, out cls, out lesson);
            using (MobileStub.formMain form = ResultsClassCommitted(teacher))
            {
                ListView lessons = PickFirst(form, "lvLessons");
                Call(form, "btDeleteLesson_Click", null, null);
                Assert.Empty(teacher.ClassLessonsTeacher(cls.id).data);
                Assert.Empty(lessons.Items);
            }
        }

        // A student row picked before any lesson is committed: each work button asks for a lesson.
        [Fact]
        public void StudentWorkButtonsAskForALessonFirst()
        {
            MobileClient teacher, student;
            JSONClass cls;
            JSONLesson lesson;
            Classroom(out teacher, out student, out cls, out lesson);
            using (MobileStub.formMain form = ResultsClassCommitted(teacher))
            {
                PickFirst(form, "lbResults");
                foreach (string button in new[] { "btDownloadStudentWork", "btUploadStudentWork", "btCompleteStudentWork", "btMarkReviewDone" })
                {
                    Call(form, button + "_Click", null, null);
                    Assert.Equal("No lesson selected", ((ToolStripStatusLabel)Field(form, "lblStatus")).Text);
                }
            }
        }
    }
}
