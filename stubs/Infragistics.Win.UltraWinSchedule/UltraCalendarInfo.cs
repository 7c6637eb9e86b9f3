// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had:
// the calendar information component that keeps the appointments and notes the program adds.
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>Keeps a calendar's appointments and notes.</summary>
    public class UltraCalendarInfo : Component
    {
        private readonly AppointmentsCollection appointments = new AppointmentsCollection();
        private readonly NotesCollection notes = new NotesCollection();

        public AppointmentsCollection Appointments
        {
            get { return this.appointments; }
        }

        public NotesCollection Notes
        {
            get { return this.notes; }
        }
    }

    /// <summary>An entry from a start to an end time with a subject.</summary>
    public class Appointment
    {
        public Appointment(DateTime startDateTime, DateTime endDateTime, string subject)
        {
            this.StartDateTime = startDateTime;
            this.EndDateTime = endDateTime;
            this.Subject = subject;
        }

        public DateTime StartDateTime { get; private set; }

        public DateTime EndDateTime { get; private set; }

        public string Subject { get; private set; }

        /// <summary>Data of the caller's own.</summary>
        public object Tag { get; set; }

        /// <summary>True when the user may not change the appointment.</summary>
        public bool Locked { get; set; }
    }

    /// <summary>A text kept for a date.</summary>
    public class Note
    {
        public Note(DateTime date, string description)
        {
            this.Date = date;
            this.Description = description;
        }

        public DateTime Date { get; private set; }

        public string Description { get; private set; }

        /// <summary>True when the user may not change the note.</summary>
        public bool Locked { get; set; }
    }

    /// <summary>The appointments of an UltraCalendarInfo, in the order they were added.</summary>
    public class AppointmentsCollection
    {
        private readonly List<Appointment> list = new List<Appointment>();

        public int Count
        {
            get { return this.list.Count; }
        }

        public Appointment this[int index]
        {
            get { return this.list[index]; }
        }

        public Appointment Add(DateTime startDateTime, DateTime endDateTime, string subject)
        {
            Appointment appointment = new Appointment(startDateTime, endDateTime, subject);
            this.list.Add(appointment);
            return appointment;
        }

        public void Clear()
        {
            this.list.Clear();
        }
    }

    /// <summary>The notes of an UltraCalendarInfo, in the order they were added.</summary>
    public class NotesCollection
    {
        private readonly List<Note> list = new List<Note>();

        public int Count
        {
            get { return this.list.Count; }
        }

        public Note this[int index]
        {
            get { return this.list[index]; }
        }

        public Note Add(DateTime date, string description)
        {
            Note note = new Note(date, description);
            this.list.Add(note);
            return note;
        }

        public void Clear()
        {
            this.list.Clear();
        }
    }
}
