using System.Collections.Generic;

namespace Project3
{
    // The department service's resources document (GET /api/resources/), as the forms read it.

    public class Resources
    {
        public Forms forms { get; set; }
        public TutorsAndLabInformation tutorsAndLabInformation { get; set; }
    }

    public class Forms
    {
        public List<GraduateForm> graduateForms { get; set; }
        public List<UndergraduateForm> undergraduateForms { get; set; }
    }

    public class GraduateForm
    {
        public string formName { get; set; }
        public string href { get; set; }
    }

    public class UndergraduateForm
    {
        public string formName { get; set; }
        public string href { get; set; }
    }

    public class TutorsAndLabInformation
    {
        public string title { get; set; }
        public string description { get; set; }
        public string tutoringLabHoursLink { get; set; }
    }
}
